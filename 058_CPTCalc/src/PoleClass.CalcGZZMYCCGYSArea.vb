' Computes an area in square metres for one pole element of the partial PoleClass and writes a
' formula text, a numeric result and a remark into calcResult. The rule list first decides which
' neighbouring element collections are gathered for deduction. The area then comes from one of
' three paths: face areas of the pole solid, a per-level sum over LevelAreaGraphy entries, or a
' rectangle perimeter built from xVal, yVal and an extra width. Each path subtracts its
' deductions, optionally multiplies by an additional-floor count, clears non-positive results and
' records deduction details. The method reads instance state such as curEle, the col* collections,
' zcDownHeight and upheight, so these must be filled before it is called.
#Region "Imports"

Imports Autodesk.Revit.DB

#End Region


Partial Public Class PoleClass


    Inherits BaseGraphy


#Region "计算柱面积"

    ''' <summary>
    ''' Only runs a calculation when zcHeight is at least cgheight and the area mode is not NotCalc;
    ''' otherwise calcResult is returned untouched.
    ''' </summary>
    Private Sub CalcGZZMYCCGYSArea(ByVal elem As Element, ByVal GZZSolid As Solid, ByVal xVal As Double, ByVal yVal As Double, ByVal mycWidth As Double, ByVal poleArea As Double, ByVal cgpoleArea As Double, ByVal colGZZMYCParam As Collection, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                                    ByVal CGAreaMethod As CptLib.CalcMethod, ByVal CGAddFloorMethod As CptLib.CalcMethod, ByVal CGSplitMethod As CptLib.CalcMethod, ByVal wkAddStr As String, ByVal cgheight As Double, ByVal isReal As Boolean, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)


        ' Holds every collection chosen by arrRule; later calls read from it.
        Dim arrInterGZZElem As New PoleAreaInterElem

        ' Set only by rule branches whose collection is non-empty after filtering or assignment;
        ' any such hit forces the solid-based path even when isReal is False.
        Dim isExistsInterDect As Boolean = False '是否存在相交检测项

        ' Receives the merge of the girder and cantilever-beam collections for the girder and
        ' board deduction calls.
        Dim colInterGirder As Collection = Nothing
        ' Extra width per side added to the perimeter in the width-based path; stays 0 in the
        ' other paths.
        Dim MycAreaRule As Double = 0
        ' Passed into ConstructGZZMYCAreaObj and then used as the multiplier of MycAreaRule in the
        ' perimeter term.
        Dim cklzCkmgsInt As Integer = 0
        ' Keeps the side area of colMCD in the result only when the matching rule was present.
        Dim IsCalcBZPole As Boolean = False
        ' Keeps DZZYArea in the result only when the matching rule was present.
        Dim existsDZZY As Boolean = False

        Dim structGraphic As CadLib.GraphicsBlock = Nothing

        ' Collects intersecting elements from the area calls and is passed to
        ' GetDedectionsCheckContent for the deduction details.
        Dim colInter As New Collection

        ' Rule labels are matched as exact strings, so a label with different wording selects
        ' nothing. A null or empty list leaves every collection unset and isExistsInterDect False.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构件") Then
                ' This group runs an intersection filter against curEle, and the flag is raised
                ' only if at least one element intersects.
                arrInterGZZElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If arrInterGZZElem.colInterZM IsNot Nothing AndAlso arrInterGZZElem.colInterZM.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("构造柱") Then
                arrInterGZZElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If arrInterGZZElem.colInterZD IsNot Nothing AndAlso arrInterGZZElem.colInterZD.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("梁托") Then
                arrInterGZZElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If arrInterGZZElem.colInterMTJ IsNot Nothing AndAlso arrInterGZZElem.colInterMTJ.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("钢筋混凝土单梁") OrElse arrRule.Contains("混凝土单梁") Then
                arrInterGZZElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If arrInterGZZElem.colInterDLJC IsNot Nothing AndAlso arrInterGZZElem.colInterDLJC.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("吊筋跳") Then
                arrInterGZZElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If arrInterGZZElem.colInterJSJ IsNot Nothing AndAlso arrInterGZZElem.colInterJSJ.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("挑梁") Then
                arrInterGZZElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If arrInterGZZElem.colInterJCL IsNot Nothing AndAlso arrInterGZZElem.colInterJCL.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("其它梁") OrElse arrRule.Contains("其他梁") Then
                arrInterGZZElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If arrInterGZZElem.colInterTXJC IsNot Nothing AndAlso arrInterGZZElem.colInterTXJC.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("钢筋砼梁") Then
                arrInterGZZElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If arrInterGZZElem.colInterSBJC IsNot Nothing AndAlso arrInterGZZElem.colInterSBJC.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("砖墙") Then
                ' Wall, girder, board and similar collections are assigned whole, without
                ' filtering or raising the flag; the later area calls do their own overlap work.
                arrInterGZZElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("圆洞墙") Then
                arrInterGZZElem.colinterQwall = colQwall
            End If
            If arrRule.Contains("连梁") Then
                arrInterGZZElem.colInterGirder = colGirder
                arrInterGZZElem.listInterRFQGirder = colRFQGirder
            End If
            ' Runs after both the link-beam and cantilever-beam checks, so the merged collection
            ' sees whichever of the two was assigned.
            AddTwoCollection(arrInterGZZElem.colInterGirder, arrInterGZZElem.colInterJCL, colInterGirder)
            If arrRule.Contains("板") Then
                arrInterGZZElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("楼梯平台板") Then
                arrInterGZZElem.colInterStairsLanding = colStairsLanding
            End If
            ' This rule and the bay-window rule below both put colMCD into the same slot; only the
            ' flags differ, and they later decide which of the two resulting areas is kept.
            If arrRule.Contains("其它独立基础") Then
                IsCalcBZPole = True
                arrInterGZZElem.colInterMCD = colMCD
            End If
            If arrRule.Contains("飘窗") Then
                existsDZZY = True
                arrInterGZZElem.colInterMCD = colMCD
            End If
            If arrRule.Contains("圈梁") Then
                arrInterGZZElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("过梁") Then
                arrInterGZZElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("墙垛") Then
                ' Both this rule and the inner-curved-wall rule copy into colInterYZQ, so with
                ' both present the two sources feed one collection.
                CopyCollection(colYZQ, arrInterGZZElem.colInterYZQ)
            End If
            If arrRule.Contains("内曲墙") Then
                CopyCollection(colYZNEQ, arrInterGZZElem.colInterYZQ)
            End If
            If arrRule.Contains("八字墙") Then
                arrInterGZZElem.colInterYZB = colYZB
            End If
            ' These three arch collections are assigned unfiltered but still raise the flag when
            ' non-empty.
            If arrRule.Contains("一砖碹") Then
                arrInterGZZElem.colInterYZYTB = colYZYTB
                If arrInterGZZElem.colInterYZYTB IsNot Nothing AndAlso arrInterGZZElem.colInterYZYTB.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("砼砖碹") Then
                arrInterGZZElem.colInterYZKTB = colYZKTB
                If arrInterGZZElem.colInterYZKTB IsNot Nothing AndAlso arrInterGZZElem.colInterYZKTB.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
            If arrRule.Contains("弧一砖碹") Then
                arrInterGZZElem.colInterYZLT = colYZLT
                If arrInterGZZElem.colInterYZLT IsNot Nothing AndAlso arrInterGZZElem.colInterYZLT.Count > 0 Then
                    isExistsInterDect = True
                End If
            End If
        End If

        ' Accumulators in square millimetres, filled by the area helpers in the non-solid paths
        ' and divided by 1000*1000 when written out.
        Dim colOverWallArr As List(Of CptLib.OverObjClass) = Nothing
        Dim interYZZGirderArea As Double = 0
        Dim interYZZJCLArea As Double = 0
        Dim interYZQArea As Double = 0
        Dim interStairsLandingArea As Double = 0
        Dim interYZBArea As Double = 0
        Dim mcdSideArea As Double = 0
        Dim DZZYArea As Double = 0
        Dim colDkAreaResult As New List(Of CptLib.OverObjClass)
        Dim dkAreaResult As Double = 0
        Dim overStairsLandingArea As Double = 0
        Dim overGirderAreaResult As Double = 0
        Dim overQwallArea As Double = 0
        Dim overCoverArea As Double = 0
        Dim interRFQGirderArea As Double = 0
        Dim gzzOverGirderArea As Double = 0
        Dim overBoardAreaResult As Double = 0
        ' Stays 0 unless GetAddfloor is called below.
        Dim cgAddFloorNum As Integer = 0
        Dim cgMoudleAreaResult As Double = 0

        ' Becomes calcResult.remark in every calculating path, describing the height and floor
        ' multipliers.
        Dim addfloorSymbolStr As String = ""
        If isPoleAmountByHeight = True Then
            ' Appends a factor of zcHeight over the height symbol when pole amount is scaled by
            ' height.
            addfloorSymbolStr += "*" & CTDbl(zcHeight) & "/" & Symbols.height
        End If

        If PubModule.ZJCCondition > 0 Then
            ' Only when ZJCCondition is positive is GetAddfloor called with cgAddFloorNum.
            ' Otherwise the count stays 0, so a FullHeight split later multiplies the result to 0
            ' and the entry is cleared.
            addfloorSymbolStr += GetAddfloor(zcHeight, cgheight, PubModule.ZJCCondition, CGAddFloorMethod.mode, cgAddFloorNum) & "/" & Symbols.number
        End If


        Dim cgysHeight As Double = 0
        Dim splitByFloor As Boolean = False
        ' Manual input means no height band is removed and nothing is split by floor. Every other
        ' mode removes cgheight from the bottom and splits by floor.
        If CGAreaMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.manualInput) Then '手工设置时,构件扣减区域没有
            cgysHeight = 0
            splitByFloor = False
        Else
            cgysHeight = cgheight
            splitByFloor = True
        End If


        ' Example: zcHeight 2800 and cgheight 3000 skip everything; zcHeight 3000 and cgheight
        ' 3000 go ahead.
        If zcHeight >= cgheight AndAlso CGAreaMethod.mode <> CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.NotCalc) Then
            If isReal = True OrElse isExistsInterDect = True Then

                ' Solid-based path: the face areas of the solid are measured directly instead of
                ' being derived from a section outline.
                calcResult.remark = addfloorSymbolStr
                '实算,需要求出各构件截面

                Dim cgYSSolid As Solid = GZZSolid
                ' The face array from the full solid is used unless FullHeight mode replaces it
                ' with the trimmed solid's faces.
                Dim CgyFaceArry As FaceArray = GetPoleMoudle(GZZSolid)
                If CGAreaMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.FullHeight) Then

                    ' Plane heights are in millimetres and are converted to Revit internal feet by
                    ' dividing by 304.8. Example: zcDownHeight 0 plus cgysHeight 300 gives a plane
                    ' at about 0.984 ft.
                    Dim cuttingPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + cgysHeight) / 304.8))
                    ' The normal points up, so CutWithHalfSpace keeps the part of the solid above
                    ' the plane, and only that part is measured.
                    cgYSSolid = BooleanOperationsUtils.CutWithHalfSpace(GZZSolid, cuttingPlane)
                    CgyFaceArry = GetPoleMoudle(cgYSSolid)

                End If

                '获取每个构件的截面 
                Dim arrResultGzz As PoleModuleInfo = GetPoleSubArea(cgYSSolid, CgyFaceArry, False, arrInterGZZElem, colInter, countItem)

                ' Side area against colMCD is measured only when the independent-foundation rule
                ' was set, and it is added, not subtracted.
                Dim mgcmycSideArea As Double = 0
                If IsCalcBZPole Then
                    mgcmycSideArea = GetMCDSideArea(cgYSSolid, colMCD)
                End If


                Dim cgysarea As Double = 0

                ' Face areas come in square feet; multiplying by 304.8 squared gives square
                ' millimetres. Example: 1 ft² becomes 92903.04 mm², or about 0.0929 m² after
                ' dividing by 1000*1000.
                If Not CgyFaceArry Is Nothing Then
                    For Each tempFace As Face In CgyFaceArry
                        cgysarea += tempFace.Area * 304.8 * 304.8
                    Next
                End If

                '合并公式
                calcResult.formula = "总面积" & CTDbl(cgysarea / 1000 / 1000) & "-圈梁" & CTDbl(arrResultGzz.InterYZZModule) & "-过梁" & CTDbl(arrResultGzz.InterYZLModule)
                ' The subtracted terms returned by GetPoleSubArea are already in square metres,
                ' which is why only the total face area is divided by 1000*1000.
                calcResult.formula &= "-墙垛" & CTDbl(arrResultGzz.InterYZQModule) & "-内曲墙" & CTDbl(arrResultGzz.InterYZNEQModule) & "-八字墙" & CTDbl(arrResultGzz.InterYZBModule)
                calcResult.formula &= "-一砖碹" & CTDbl(arrResultGzz.InterYZYTBModule) & "-砼砖碹" & CTDbl(arrResultGzz.InterYZKTBModule) & "-弧一砖碹" & CTDbl(arrResultGzz.InterYZLTModule) & "-构造柱" & CTDbl(arrResultGzz.InterZDModule)
                calcResult.formula &= "-构件-" & CTDbl(arrResultGzz.InterZMModule) & "-独立柱" & CTDbl(arrResultGzz.InterPoleModule)
                calcResult.formula &= "-砖墙" & CTDbl(arrResultGzz.InterTWallModule) & "-连梁" & CTDbl(arrResultGzz.InterGirderModule) & "-梁托" & CTDbl(arrResultGzz.InterMTJModule)
                calcResult.formula &= "-钢筋混凝土单梁" & CTDbl(arrResultGzz.InterDLJCModule) & "-吊筋跳" & CTDbl(arrResultGzz.InterJSJModule) & "-挑梁" & CTDbl(arrResultGzz.InterJCLModule)
                calcResult.formula &= "-其它梁" & CTDbl(arrResultGzz.InterTXJCModule) & "-钢筋砼梁" & CTDbl(arrResultGzz.InterSBJCModule) & "-钢筋砼过梁" & CTDbl(arrResultGzz.InterRFQGirderModule) & "-板" & CTDbl(arrResultGzz.InterBoardModule)
                calcResult.formula &= "-楼梯平台板" & CTDbl(arrResultGzz.InterStairsLandingModule) & "-其它独立基础" & CTDbl(arrResultGzz.InterMCDModule)
                calcResult.formula &= "-老虎窗" & CTDbl(arrResultGzz.InterLJYModule) & "-圆洞墙截面" & CTDbl(arrResultGzz.InterQWallModule)
                calcResult.formula &= "-飘窗" & CTDbl(mgcmycSideArea)
                '计算面积
                calcResult.result = cgysarea / 1000 / 1000 - (arrResultGzz.InterYZZModule + arrResultGzz.InterYZLModule + arrResultGzz.InterYZQModule + arrResultGzz.InterYZNEQModule + arrResultGzz.InterYZBModule + arrResultGzz.InterYZYTBModule _
                                                        + arrResultGzz.InterYZKTBModule + arrResultGzz.InterZDModule + arrResultGzz.InterZMModule + arrResultGzz.InterPoleModule + arrResultGzz.InterTWallModule + arrResultGzz.InterGirderModule _
                                                        + arrResultGzz.InterJCLModule + arrResultGzz.InterBoardModule + arrResultGzz.InterStairsLandingModule + arrResultGzz.InterMTJModule + arrResultGzz.InterDLJCModule + arrResultGzz.InterMCDModule + arrResultGzz.InterLJYModule + arrResultGzz.InterQWallModule _
                                                        + arrResultGzz.InterJSJModule + arrResultGzz.InterTXJCModule + arrResultGzz.InterSBJCModule + arrResultGzz.InterYZLTModule + arrResultGzz.InterRFQGirderModule) _
                                                        + mgcmycSideArea
                ' For a FullHeight split, the whole expression is wrapped in brackets and
                ' multiplied by the additional-floor count. Example: 2.5 m² with a count of 3
                ' gives 7.5.
                If CGSplitMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.FullHeight) Then
                    calcResult.formula = "(" & calcResult.formula & ")" & "*" & cgAddFloorNum
                    calcResult.result *= cgAddFloorNum
                End If

                ' A zero or negative net area is stored as 0 with empty formula and remark, so
                ' over-deduction never yields a negative entry.
                If calcResult.result <= 0 Then
                    calcResult.formula = ""
                    calcResult.result = 0
                    calcResult.remark = ""
                End If
                '计算描述 
                GetDedectionsCheckContent(CgyFaceArry, colInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Else
                '非实算  


                If wkAddStr = CptLib.SkpOper.Treatment Then

                    ' Manual mode takes the gross area from poleArea; otherwise it is derived from
                    ' the level parameters and cgheight. Both are in square millimetres.
                    If CGAreaMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.manualInput) Then
                        cgMoudleAreaResult = poleArea
                    Else
                        cgMoudleAreaResult = GetMYCCGArea(colGZZMYCParam, cgheight)
                    End If

                    calcResult.remark = addfloorSymbolStr
                    ' The accumulators are reset before the level loop so the loop is the only
                    ' source of these values.
                    colOverWallArr = Nothing
                    mcdSideArea = 0
                    DZZYArea = 0

                    ' Each level runs three calls in order: wall overlap, then girder, board and
                    ' stair-landing overlap, then round-hole wall and colMCD overlap. Each call
                    ' receives the overlap list built by the calls before it.
                    For Each lMycparam As LevelAreaGraphy In colGZZMYCParam


                        ' Fresh lists on each level keep one level's overlaps out of the next
                        ' level's deduction calls.
                        colOverWallArr = New List(Of CptLib.OverObjClass)
                        colDkAreaResult = New List(Of CptLib.OverObjClass)

                        overGirderAreaResult += GetGZZMYCModuleOverWallArea(curEle, lMycparam, arrInterGZZElem.colInterYZZ, arrInterGZZElem.colInterYZL, arrInterGZZElem.colInterTWall, Nothing, Nothing, False, True, Nothing, splitByFloor, cgysHeight, colOverWallArr,
                                       interYZZGirderArea, interYZZJCLArea, mcdSideArea, DZZYArea, colInter, interYZQArea, arrInterGZZElem.colInterYZQ, interYZBArea, arrInterGZZElem.colInterYZB, interStairsLandingArea)

                        If colOverWallArr IsNot Nothing AndAlso colOverWallArr.Count > 0 Then
                            colDkAreaResult.AddRange(colOverWallArr)
                        End If

                        ' Takes colOverWallArr and colDkAreaResult from the wall step and adds its
                        ' amounts to the board, girder, RFQ girder, landing and cover
                        ' accumulators.
                        GetGZZMYCModuleOverGirderAndBoardArea(curEle, lMycparam, 0, arrInterGZZElem.colInterBoard, colInterGirder, arrInterGZZElem.listInterRFQGirder, colPole, arrInterGZZElem.colInterStairsLanding, True, True, splitByFloor, cgysHeight, colOverWallArr, Nothing,
                                       colDkAreaResult, overBoardAreaResult, gzzOverGirderArea, interRFQGirderArea, dkAreaResult, overStairsLandingArea, 0, overCoverArea, colInter)

                        ' The wall and girder amounts collected for this level are passed in as
                        ' colDkAreaResult; the returned amount is added to the hole-wall total.
                        overQwallArea += GetGZZMYCModuleOverWallArea(curEle, lMycparam, Nothing, Nothing, arrInterGZZElem.colinterQwall, Nothing, arrInterGZZElem.colInterMCD, True, True, colDkAreaResult, splitByFloor, cgysHeight, Nothing,
                                       0, 0, mcdSideArea, DZZYArea, colInter, 0, Nothing, 0, Nothing, 0)

                    Next

                    ' The side areas are always computed by the calls above but are discarded
                    ' unless their rule was present.
                    If Not IsCalcBZPole Then
                        mcdSideArea = 0
                    End If
                    If Not existsDZZY Then
                        DZZYArea = 0
                    End If

                    '公式
                    calcResult.formula = "总面积" & CTDbl(cgMoudleAreaResult / 1000 / 1000) & "-砖墙" & CTDbl(interYZZGirderArea / 1000 / 1000) & "-海曼砖" & CTDbl(interYZZJCLArea / 1000 / 1000) & "-内曲墙" & CTDbl(interYZQArea / 1000 / 1000) _
                                            & "-楼梯平台" & CTDbl(interStairsLandingArea / 1000 / 1000) & "-八字墙" & CTDbl(interYZBArea / 1000 / 1000) & "-二次结构(梁)" & CTDbl(overGirderAreaResult / 1000 / 1000) & "-老虎窗" & CTDbl(overQwallArea / 1000 / 1000) _
                                            & "-混凝土梁" & CTDbl(gzzOverGirderArea / 1000 / 1000) & "-钢筋砼过梁" & CTDbl(interRFQGirderArea / 1000 / 1000) & "-平台板" & CTDbl(overStairsLandingArea / 1000 / 1000) _
                                            & "-板" & CTDbl(overBoardAreaResult / 1000 / 1000) & "-压顶" & CTDbl(overCoverArea / 1000 / 1000) & "-圈梁过梁" & CTDbl(dkAreaResult / 1000 / 1000) _
                                            & "-圆形内墙面" & CTDbl(DZZYArea / 1000 / 1000) & "-飘窗" & CTDbl(mcdSideArea / 1000 / 1000)

                    '汇总面积
                    calcResult.result = (cgMoudleAreaResult - interYZZGirderArea - interYZZJCLArea - interYZQArea - interStairsLandingArea - interYZBArea - overGirderAreaResult - overQwallArea _
                                         - gzzOverGirderArea - overStairsLandingArea - overBoardAreaResult - overCoverArea - dkAreaResult - DZZYArea + mcdSideArea - interRFQGirderArea) / 1000 / 1000
                    ' Same floor-count multiplication as in the solid path, applied after the
                    ' square-millimetre to square-metre conversion.
                    If CGSplitMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.FullHeight) Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & cgAddFloorNum
                        calcResult.result *= cgAddFloorNum
                    End If

                    If calcResult.result <= 0 Then
                        calcResult.formula = ""
                        calcResult.result = 0
                        calcResult.remark = ""
                    End If
                    '计算描述  
                    GetDedectionsCheckContent(curEle, colInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

                Else
                    '手动输入宽度
                    If wkAddStr = CptLib.SkpOper.Input Then

                        ' With manual input, the extra width comes from mycWidth.
                        MycAreaRule = mycWidth

                    Else
                        ' Any other value of wkAddStr is parsed as a number; CDbl throws if it is
                        ' not numeric.
                        MycAreaRule = CDbl(wkAddStr)

                    End If


#Region "具体实现"
                    calcResult.remark = addfloorSymbolStr

                    ' Builds the section object from the pole's width, length and extra width.
                    ' structLines, derived from it, is shared by the wall and girder deduction
                    ' calls.
                    structGraphic = ConstructGZZMYCAreaObj(PubModule.m_doc, curEle, xVal, yVal, MycAreaRule, cklzCkmgsInt)

                    Dim structLines As Collection = TransAreaobjToLineObj(structGraphic)

                    colOverWallArr = Nothing
                    mcdSideArea = 0
                    DZZYArea = 0
                    ' Unlike the per-level path, these results are assigned once rather than
                    ' summed, since there is a single section.
                    overGirderAreaResult = GetPoleModuleOverWallArea(curEle, structGraphic, structLines, arrInterGZZElem.colInterYZZ, arrInterGZZElem.colInterYZL, arrInterGZZElem.colInterTWall, Nothing, Nothing, False, True, Nothing, splitByFloor, cgysHeight, colOverWallArr,
                                           interYZZGirderArea, interYZZJCLArea, mcdSideArea, DZZYArea, colInter, interYZQArea, arrInterGZZElem.colInterYZQ, interYZBArea, arrInterGZZElem.colInterYZB, interStairsLandingArea)

                    colDkAreaResult = New List(Of CptLib.OverObjClass)
                    If colOverWallArr IsNot Nothing AndAlso colOverWallArr.Count > 0 Then
                        colDkAreaResult.AddRange(colOverWallArr)
                    End If

                    ' Receives the extra width as well, in addition to the inputs used by the
                    ' per-level version.
                    GetPoleModuleOverGirderAndBoardArea(curEle, structLines, 0, arrInterGZZElem.colInterBoard, colInterGirder, arrInterGZZElem.listInterRFQGirder, colPole, MycAreaRule, arrInterGZZElem.colInterStairsLanding, True, True, splitByFloor, cgysHeight, colOverWallArr, Nothing,
                                    colDkAreaResult, overBoardAreaResult, gzzOverGirderArea, interRFQGirderArea, dkAreaResult, overStairsLandingArea, 0, overCoverArea, colInter)

                    ' Runs last so it can read the wall and girder overlaps gathered in
                    ' colDkAreaResult.
                    overQwallArea = GetPoleModuleOverWallArea(curEle, structGraphic, structLines, Nothing, Nothing, arrInterGZZElem.colinterQwall, Nothing, arrInterGZZElem.colInterMCD, True, True, colDkAreaResult, splitByFloor, cgysHeight, Nothing,
                                    0, 0, mcdSideArea, DZZYArea, colInter, 0, Nothing, 0, Nothing, 0)
                    ' As in the per-level path, the side areas count only when their rule was
                    ' present.
                    If Not IsCalcBZPole Then
                        mcdSideArea = 0
                    End If
                    If Not existsDZZY Then
                        DZZYArea = 0
                    End If


                    '合并公式

                    calcResult.formula = "宽" & CTDbl(xVal / 1000) & "*长" & CTDbl(yVal / 1000) & "(" & CTDbl(MycAreaRule / 1000) & ")" & "*" & cklzCkmgsInt _
                                        & "*(" & CTDbl((upheight - zcDownHeight) / 1000) & "-" & CTDbl(cgysHeight / 1000) _
                                        & ")-砖墙" & CTDbl(interYZZGirderArea / 1000 / 1000) & "-海曼砖" & CTDbl(interYZZJCLArea / 1000 / 1000) & "-内曲墙" & CTDbl(interYZQArea / 1000 / 1000) & "-楼梯平台" & CTDbl(interStairsLandingArea / 1000 / 1000) & "-八字墙" & CTDbl(interYZBArea / 1000 / 1000) _
                                        & "-二次结构(梁)" & CTDbl(overGirderAreaResult / 1000 / 1000) & "-老虎窗" & CTDbl(overQwallArea / 1000 / 1000) _
                                        & "-混凝土梁" & CTDbl(gzzOverGirderArea / 1000 / 1000) & "-钢筋砼过梁" & CTDbl(interRFQGirderArea / 1000 / 1000) & "-平台板" & CTDbl(overStairsLandingArea / 1000 / 1000) _
                                        & "-板" & CTDbl(overBoardAreaResult / 1000 / 1000) & "-压顶" & CTDbl(overCoverArea / 1000 / 1000) & "-圈梁过梁" & CTDbl(dkAreaResult / 1000 / 1000) _
                                        & "-圆形内墙面" & CTDbl(DZZYArea / 1000 / 1000) & "-飘窗" & CTDbl(mcdSideArea / 1000 / 1000)


                    ' The gross area is perimeter times height. Example: x 400, y 300, extra width
                    ' 60 with count 2 gives 1400+120=1520 mm. With upheight minus zcDownHeight of
                    ' 3000 and cgysHeight 0 that is 4,560,000 mm², or 4.56 m² before deductions.
                    calcResult.result = (((xVal + yVal) * 2 + MycAreaRule * cklzCkmgsInt) * (upheight - zcDownHeight - cgysHeight) - interYZZGirderArea - interYZZJCLArea - interYZQArea - interStairsLandingArea - interYZBArea - overGirderAreaResult - overQwallArea _
                                            - gzzOverGirderArea - overStairsLandingArea - overBoardAreaResult - overCoverArea - dkAreaResult - DZZYArea + mcdSideArea - interRFQGirderArea) / 1000 / 1000

                    ' The floor-count factor applies after deductions, so deductions are scaled
                    ' too.
                    If CGSplitMethod.mode = CptLib.EnumHelper.getEnumDescription(CptLib.cgysAreamethod.FullHeight) Then
                        calcResult.formula = "(" & calcResult.formula & ")" & "*" & cgAddFloorNum
                        calcResult.result *= cgAddFloorNum
                    End If

                    ' Clearing also removes the remark set earlier, leaving an empty entry.
                    If calcResult.result <= 0 Then
                        calcResult.formula = ""
                        calcResult.result = 0
                        calcResult.remark = ""
                    End If
                    '计算描述 
                    GetDedectionsCheckContent(curEle, colInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)


#End Region

                End If


            End If
        End If

    End Sub


#End Region


End Class
