' Works out concrete volumes for the columns on either side of a wall element and for the girders
' above and below it, plus the parts of those volumes that lie above a height threshold. Each
' method turns a list of rule names into a parameter object. Some rules attach a stored collection
' whole. Others first filter it with FilterIntersectElement against curEle, and any non-empty
' result sets a flag. The object and flags go to shared volume routines once per side. Formula
' strings are built alongside the numbers. The threshold variants depend on CGCondition,
' ZJCCondition and addNum.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CPTCalc.ProjectClass

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared, so one value is held for the whole class rather than per instance, and being Public
    ''' it can be read or reassigned from outside.
    ''' </summary>
    Public Shared MFno As Integer = 942
    ''' <summary>
    ''' The element collections below start as Nothing and are read by every method here, either
    ''' passed on whole or narrowed by FilterIntersectElement to the elements meeting curEle.
    ''' </summary>
    Private ColXG As Collection = Nothing
    Private ColZM As Collection = Nothing
    Private ColZD As Collection = Nothing
    ''' <summary>
    ''' Handed over unfiltered when the pole rules include "柱", so every element in it is offered to
    ''' calcPoleVol, not only those meeting curEle.
    ''' </summary>
    Private ColPole As Collection = Nothing
    ''' <summary>
    ''' Also passed whole, for the "结构板" rule in both the pole and girder methods; it never sets
    ''' isIntersectBeam.
    ''' </summary>
    Private ColFloor As Collection = Nothing
    Private ColTWall As Collection = Nothing
    Private ColGirder As Collection = Nothing
    Private ColLB As Collection = Nothing
    Private ColDLJC As Collection = Nothing
    Private ColMtj As Collection = Nothing
    Private ColJCL As Collection = Nothing
    Private ColLJY As Collection = Nothing
    Private ColMCD As Collection = Nothing
    Private ColStairsLanding As Collection = Nothing
    Private ColJSJ As Collection = Nothing
    Private ColTXJC As Collection = Nothing
    Private ColSBJC As Collection = Nothing
    ''' <summary>
    ''' Used only by the girder methods, as colInterPole when the rule list has "柱"; the pole
    ''' methods use ColPole instead.
    ''' </summary>
    Private ColKQZ As Collection = Nothing
    ''' <summary>
    ''' Given to the girder routine as colInterTYTG under the "铁皮通风管" rule, together with the
    ''' caller's own colTYTGParam.
    ''' </summary>
    Private ColTYTG As Collection = Nothing
    Private ColYX As Collection = Nothing
    Private ColYP As Collection = Nothing
    Private ColStairs As Collection = Nothing

    '计算人防剪力墙两侧柱的体积
    Private Sub CalcRfqPoleVol(ByVal leftPoleInfo As PoleCalcInfo, ByVal rightPoleInfo As PoleCalcInfo, ByVal arrRulePole As ArrayList, ByRef result As Double, ByRef formula As String, ByVal col3DCheckId As Collection, ByVal countItem As String)
        ' Collects the neighbouring elements that calcPoleVol should take into account; fields
        ' left unset stay at their defaults.
        Dim poleInterParam As New PoleVolInterElem
        Dim isIntersectBeam As Boolean = False
        ' A Nothing or empty rule list skips all lookups, so both poles are measured with a bare
        ' parameter object and isIntersectBeam False.
        If Not arrRulePole Is Nothing AndAlso arrRulePole.Count > 0 Then
            If arrRulePole.Contains("柱") Then
                poleInterParam.colInterPole = ColPole
            End If
            If arrRulePole.Contains("砖墙") Then
                ' Only elements that meet curEle are kept, and the flag below is raised only if at
                ' least one is found.
                poleInterParam.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If Not poleInterParam.colInterZM Is Nothing AndAlso poleInterParam.colInterZM.Count > 0 Then
                    ' One shared flag covers every filtered rule, so a hit from any of them marks
                    ' both poles as intersected.
                    isIntersectBeam = True
                End If
            End If
            If arrRulePole.Contains("墙体加固") Then
                poleInterParam.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If Not poleInterParam.colInterMTJ Is Nothing AndAlso poleInterParam.colInterMTJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRulePole.Contains("独立基础") Then
                poleInterParam.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If Not poleInterParam.colInterDLJC Is Nothing AndAlso poleInterParam.colInterDLJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("集水井") Then
                poleInterParam.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If Not poleInterParam.colInterJSJ Is Nothing AndAlso poleInterParam.colInterJSJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            ' The same "集水井" rule also fills colInterJCL from ColJCL, so both fields are set or
            ' neither is.
            If arrRulePole.Contains("集水井") Then
                poleInterParam.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If Not poleInterParam.colInterJCL Is Nothing AndAlso poleInterParam.colInterJCL.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("铁皮通风管") Then
                poleInterParam.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If Not poleInterParam.colInterTXJC Is Nothing AndAlso poleInterParam.colInterTXJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("壁柱") Then
                poleInterParam.colInterZD = FilterIntersectElement(curEle, ColZD, True)
                If Not poleInterParam.colInterZD Is Nothing AndAlso poleInterParam.colInterZD.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("水泵基础") Then
                poleInterParam.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If Not poleInterParam.colInterSBJC Is Nothing AndAlso poleInterParam.colInterSBJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            ' Unlike the filtered rules, assigning the whole collection here leaves
            ' isIntersectBeam unchanged.
            If arrRulePole.Contains("结构板") Then
                poleInterParam.colInterBoard = ColFloor
            End If

            If arrRulePole.Contains("悬挂") Then
                poleInterParam.colInterXG = FilterIntersectElement(curEle, ColXG, True)
                If Not poleInterParam.colInterXG Is Nothing AndAlso poleInterParam.colInterXG.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

        End If

        Dim tmpLeftFormula As String = ""
        ' result is ByRef and added to, not assigned, so the caller's incoming value is kept and
        ' both pole volumes are summed onto it.
        result += calcPoleVol(leftPoleInfo, poleInterParam, isIntersectBeam, tmpLeftFormula, col3DCheckId, countItem)

        Dim tmpRightFormula As String = ""
        result += calcPoleVol(rightPoleInfo, poleInterParam, isIntersectBeam, tmpRightFormula, col3DCheckId, countItem)
        ' result receives the two returned volumes as they are, while the "1/2×" prefixes exist
        ' only in this text. For example, side formulas "0.3×0.4×3" and "0.3×0.4×2.8" give
        ' "1/2×柱0.3×0.4×3+1/2× 柱0.3×0.4×2.8m3".
        formula = "1/2×柱" & tmpLeftFormula & "+1/2× 柱" & tmpRightFormula & "m3"
    End Sub

    '计算人防剪力墙两侧柱的超高体积
    Private Sub CalcRfqPoleCGVol(ByVal leftPoleInfo As PoleCalcInfo, ByVal rightPoleInfo As PoleCalcInfo, ByVal arrRulePole As ArrayList,
                                 ByVal cgVolMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                                 ByRef result As Double, ByRef formula As String, ByRef remark As String, ByRef addNum As Integer, ByVal col3DCheckId As Collection, ByVal countItem As String)
        ' The rule-to-collection mapping below matches CalcRfqPoleVol line for line, so a rule
        ' added to one method has to be added to the other to keep normal and over-height volumes
        ' consistent.
        Dim poleInterParam As New PoleVolInterElem
        Dim isIntersectBeam As Boolean = False
        If Not arrRulePole Is Nothing AndAlso arrRulePole.Count > 0 Then
            If arrRulePole.Contains("柱") Then
                poleInterParam.colInterPole = ColPole
            End If
            If arrRulePole.Contains("砖墙") Then
                poleInterParam.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If Not poleInterParam.colInterZM Is Nothing AndAlso poleInterParam.colInterZM.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRulePole.Contains("墙体加固") Then
                poleInterParam.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If Not poleInterParam.colInterMTJ Is Nothing AndAlso poleInterParam.colInterMTJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRulePole.Contains("独立基础") Then
                poleInterParam.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If Not poleInterParam.colInterDLJC Is Nothing AndAlso poleInterParam.colInterDLJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("集水井") Then
                poleInterParam.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If Not poleInterParam.colInterJSJ Is Nothing AndAlso poleInterParam.colInterJSJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("集水井") Then
                poleInterParam.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If Not poleInterParam.colInterJCL Is Nothing AndAlso poleInterParam.colInterJCL.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("铁皮通风管") Then
                poleInterParam.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If Not poleInterParam.colInterTXJC Is Nothing AndAlso poleInterParam.colInterTXJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("壁柱") Then
                poleInterParam.colInterZD = FilterIntersectElement(curEle, ColZD, True)
                If Not poleInterParam.colInterZD Is Nothing AndAlso poleInterParam.colInterZD.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("水泵基础") Then
                poleInterParam.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If Not poleInterParam.colInterSBJC Is Nothing AndAlso poleInterParam.colInterSBJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRulePole.Contains("结构板") Then
                poleInterParam.colInterBoard = ColFloor
            End If

            If arrRulePole.Contains("悬挂") Then
                poleInterParam.colInterXG = FilterIntersectElement(curEle, ColXG, True)
                If Not poleInterParam.colInterXG Is Nothing AndAlso poleInterParam.colInterXG.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
        End If

        ' addNum is zeroed first. When ZJCCondition is not positive, GetAddfloor is skipped, the
        ' 分段计算 branch doesn't scale, and the caller receives 0.
        addNum = 0
        ' Only the left pole's upHeight is passed, so the thresholds obtained here are applied to
        ' both the left and the right pole.
        Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, leftPoleInfo.upHeight, CGCondition, ZJCCondition)
        If ZJCCondition > 0 Then
            ' CInt rounds rather than truncates, and on a .5 it rounds to even, so a height of 4.5
            ' becomes 4 and 5.5 becomes 6 before GetAddfloor sees it. remark is appended to, not
            ' replaced.
            remark += GetAddfloor(CInt(leftPoleInfo.height), CInt(CGCondition), ZJCCondition, cgAddFloorMethod.mode, addNum) & "时。"
        End If

        Dim tmpLeftFormula As String = ""
        Dim tmpLeftVol As Double = 0

        '计算左边柱
        If leftPoleInfo.height > CGCondition Then
            ' A pole not taller than CGCondition adds nothing and leaves its formula empty; this
            ' is judged separately for each side.
            tmpLeftVol += calcPoleCGVol(leftPoleInfo, poleInterParam, cgVolMethod, isIntersectBeam, tmpLeftFormula, col3DCheckId, countItem)
            ' Scaling happens only when both conditions hold. For example, a returned volume of
            ' 0.12 with addNum 3 becomes 0.36, and the formula gains a leading bracket and "×3".
            If ZJCCondition > 0 AndAlso cgSplitMethod.mode = "分段计算" Then
                tmpLeftFormula = "(" & tmpLeftFormula & "×" & addNum
                tmpLeftVol *= addNum
            End If
        End If

        Dim tmpRightFormula As String = ""
        Dim tmpRightVol As Double = 0

        '计算右边柱
        If rightPoleInfo.height > CGCondition Then
            ' Same test as the left side but on the right pole's own height, still against the
            ' threshold taken from the left pole.
            tmpRightVol += calcPoleCGVol(rightPoleInfo, poleInterParam, cgVolMethod, isIntersectBeam, tmpRightFormula, col3DCheckId, countItem)
            If ZJCCondition > 0 AndAlso cgSplitMethod.mode = "分段计算" Then
                tmpRightFormula = "(" & tmpRightFormula & "×" & addNum
                tmpRightVol *= addNum
            End If
        End If

        ' Assigned rather than added, so unlike CalcRfqPoleVol any value the caller passed in is
        ' discarded.
        result = tmpLeftVol + tmpRightVol
        ' When a side is below the threshold its part is empty, giving text such as "1/2×柱+1/2×
        ' 柱…m3".
        formula = "1/2×柱" & tmpLeftFormula & "+1/2× 柱" & tmpRightFormula & "m3"
    End Sub

    '计算人防剪力墙上下梁的体积
    Private Sub CalcRfqGirderVol(ByVal topGirderInfo As GirderCalcInfo, ByVal bottomGirderInfo As GirderCalcInfo, ByVal arrRuleGirder As ArrayList, ByVal colLFQPole As Collection, ByVal colTYTGParam As Collection,
                               ByRef result As Double, ByRef formula As String, ByVal col3DCheckId As Collection, ByVal countItem As String)
        ' Filled from arrRuleGirder below and shared by the top and bottom calcGirderVol calls.
        Dim GirderInterParam As New GirderVolInterELem
        ' These flags are cleared first so that only this call's rules, such as "圈梁", decide them
        ' before calcGirderVol reads them.
        topGirderInfo.isSubGirder = False
        bottomGirderInfo.isSubGirder = False
        topGirderInfo.isSubTwall = False
        bottomGirderInfo.isSubTwall = False
        Dim isIntersectRFQPole As Boolean = False
        Dim isIntersectBeam As Boolean = False
        Dim colStrTYTG As Collection = Nothing
        Dim isIntersectWall As Boolean = False
        Dim isIntersectWall2 As Boolean = False
        Dim isIntersectWall3 As Boolean = False
        If Not arrRuleGirder Is Nothing AndAlso arrRuleGirder.Count > 0 Then
            ' The girder routine gets two column sets: ColKQZ as colInterPole and the caller's
            ' colLFQPole as colInterRFQPole.
            If arrRuleGirder.Contains("柱") Then
                GirderInterParam.colInterPole = ColKQZ
                GirderInterParam.colInterRFQPole = colLFQPole
            End If
            If arrRuleGirder.Contains("悬挂") Then
                GirderInterParam.colInterXG = FilterIntersectElement(curEle, ColXG, True)
                If Not GirderInterParam.colInterXG Is Nothing AndAlso GirderInterParam.colInterXG.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRuleGirder.Contains("砖墙") Then
                GirderInterParam.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If Not GirderInterParam.colInterZM Is Nothing AndAlso GirderInterParam.colInterZM.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            ' The three wall rules all point colInterTWall at the same ColTWall but each raises
            ' its own flag, and a later rule never clears an earlier one, so several can be True
            ' together.
            If arrRuleGirder.Contains("非砼墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall = True
            End If

            If arrRuleGirder.Contains("混凝土墙") OrElse arrRuleGirder.Contains("砼墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall2 = True
            End If

            If arrRuleGirder.Contains("剪力墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall3 = True
            End If

            ' Besides attaching ColGirder, this marks both girder infos so calcGirderVol treats
            ' them as subtracting girders.
            If arrRuleGirder.Contains("圈梁") Then
                GirderInterParam.colInterGirder = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
            End If

            If arrRuleGirder.Contains("结构板") Then
                GirderInterParam.colInterBoard = ColFloor
            End If

            If arrRuleGirder.Contains("预制楼板") Then

            End If

            ' colStrTYTG stays Nothing unless this rule is present, and it is passed to
            ' calcGirderVol in either case.
            If arrRuleGirder.Contains("铁皮通风管") Then
                colStrTYTG = colTYTGParam
                GirderInterParam.colInterTYTG = ColTYTG
            End If
            ' This rule only sets a flag; no collection is attached for it.
            If arrRuleGirder.Contains("压顶") Then
                isIntersectRFQPole = True
            End If

            If arrRuleGirder.Contains("墙体加固") Then
                GirderInterParam.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If Not GirderInterParam.colInterMTJ Is Nothing AndAlso GirderInterParam.colInterMTJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRuleGirder.Contains("独立基础") Then
                GirderInterParam.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If Not GirderInterParam.colInterDLJC Is Nothing AndAlso GirderInterParam.colInterDLJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("集水井") Then
                GirderInterParam.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If Not GirderInterParam.colInterJSJ Is Nothing AndAlso GirderInterParam.colInterJSJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("集水井") Then
                GirderInterParam.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If Not GirderInterParam.colInterJCL Is Nothing AndAlso GirderInterParam.colInterJCL.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            ' A second "铁皮通风管" test also filters ColTXJC against curEle, so that one rule name
            ' sets three things.
            If arrRuleGirder.Contains("铁皮通风管") Then
                GirderInterParam.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If Not GirderInterParam.colInterTXJC Is Nothing AndAlso GirderInterParam.colInterTXJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("水泵基础") Then
                GirderInterParam.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If Not GirderInterParam.colInterSBJC Is Nothing AndAlso GirderInterParam.colInterSBJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
        End If

        Dim tmpTopFormula As String = ""
        ' Top and bottom girders get the identical parameter object and flags; only the
        ' GirderCalcInfo and formula differ. Both results are added to the caller's ByRef result.
        result += calcGirderVol(topGirderInfo, GirderInterParam, isIntersectBeam, isIntersectRFQPole, colStrTYTG, tmpTopFormula, isIntersectWall, isIntersectWall2, isIntersectWall3, col3DCheckId, countItem)

        Dim tmpBottomFormula As String = ""
        result += calcGirderVol(bottomGirderInfo, GirderInterParam, isIntersectBeam, isIntersectRFQPole, colStrTYTG, tmpBottomFormula, isIntersectWall, isIntersectWall2, isIntersectWall3, col3DCheckId, countItem)

        ' The formula text labels the top part with "1/2×" and the bottom without it, while result
        ' sums both volumes as returned.
        formula = "1/2×压顶JLTO" & tmpTopFormula & "+压顶JLBO" & tmpBottomFormula & "m3"
    End Sub

    '计算人防剪力墙上下梁的超高体积
    Private Sub CalcRfqGirderCGVol(ByVal topGirderInfo As GirderCalcInfo, ByVal bottomGirderInfo As GirderCalcInfo, ByVal arrRuleGirder As ArrayList, ByVal colLFQPole As Collection, ByVal colTYTGParam As Collection,
                                addNum As Integer, ByVal CGSplitMethod As CalcMethod,
                                ByRef result As Double, ByRef formula As String, ByVal col3DCheckId As Collection, ByVal countItem As String)
        ' The rule mapping matches CalcRfqGirderVol exactly. This method does not call
        ' GetJLCGZJCCondition, so CGCondition and ZJCCondition hold whatever an earlier call left,
        ' such as the one in CalcRfqPoleCGVol.
        Dim GirderInterParam As New GirderVolInterELem
        topGirderInfo.isSubGirder = False
        bottomGirderInfo.isSubGirder = False
        topGirderInfo.isSubTwall = False
        bottomGirderInfo.isSubTwall = False
        ' Set only by the "压顶" rule and passed to calcGirderVol for both girders.
        Dim isIntersectRfqPole As Boolean = False
        Dim colStrTYTG As Collection = Nothing
        Dim isIntersectBeam As Boolean = False
        Dim isIntersectWall As Boolean = False
        Dim isIntersectWall2 As Boolean = False
        Dim isIntersectWall3 As Boolean = False
        If Not arrRuleGirder Is Nothing AndAlso arrRuleGirder.Count > 0 Then
            If arrRuleGirder.Contains("柱") Then
                GirderInterParam.colInterPole = ColKQZ
                GirderInterParam.colInterRFQPole = colLFQPole
            End If
            If arrRuleGirder.Contains("悬挂") Then
                GirderInterParam.colInterXG = FilterIntersectElement(curEle, ColXG, True)
                If Not GirderInterParam.colInterXG Is Nothing AndAlso GirderInterParam.colInterXG.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRuleGirder.Contains("砖墙") Then
                GirderInterParam.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If Not GirderInterParam.colInterZM Is Nothing AndAlso GirderInterParam.colInterZM.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRuleGirder.Contains("非砼墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall = True
            End If

            If arrRuleGirder.Contains("混凝土墙") OrElse arrRuleGirder.Contains("砼墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall2 = True
            End If

            If arrRuleGirder.Contains("剪力墙") Then
                GirderInterParam.colInterTWall = ColTWall
                isIntersectWall3 = True
            End If

            If arrRuleGirder.Contains("圈梁") Then
                GirderInterParam.colInterGirder = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
            End If

            If arrRuleGirder.Contains("结构板") Then
                GirderInterParam.colInterBoard = ColFloor
            End If

            If arrRuleGirder.Contains("预制楼板") Then

            End If

            If arrRuleGirder.Contains("铁皮通风管") Then
                colStrTYTG = colTYTGParam
                GirderInterParam.colInterTYTG = ColTYTG
            End If
            If arrRuleGirder.Contains("压顶") Then
                isIntersectRfqPole = True
            End If

            If arrRuleGirder.Contains("墙体加固") Then
                GirderInterParam.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If Not GirderInterParam.colInterMTJ Is Nothing AndAlso GirderInterParam.colInterMTJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If
            If arrRuleGirder.Contains("独立基础") Then
                GirderInterParam.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If Not GirderInterParam.colInterDLJC Is Nothing AndAlso GirderInterParam.colInterDLJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("集水井") Then
                GirderInterParam.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If Not GirderInterParam.colInterJSJ Is Nothing AndAlso GirderInterParam.colInterJSJ.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("集水井") Then
                GirderInterParam.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If Not GirderInterParam.colInterJCL Is Nothing AndAlso GirderInterParam.colInterJCL.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("铁皮通风管") Then
                GirderInterParam.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If Not GirderInterParam.colInterTXJC Is Nothing AndAlso GirderInterParam.colInterTXJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

            If arrRuleGirder.Contains("水泵基础") Then
                GirderInterParam.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If Not GirderInterParam.colInterSBJC Is Nothing AndAlso GirderInterParam.colInterSBJC.Count > 0 Then
                    isIntersectBeam = True
                End If
            End If

        End If

        ' The top and bottom parts start at zero, so a girder that fails its height test
        ' contributes 0 and an empty formula.
        Dim tmpTopFormula As String = ""
        Dim tmpTopVol As Double = 0

        '计算上圈梁
        If topGirderInfo.zcheight > CGCondition Then
            ' Girders are compared by zcheight, not by height as the poles are; with CGCondition
            ' 3.6, a zcheight of 3.6 is excluded and 3.7 is included.
            tmpTopVol += calcGirderVol(topGirderInfo, GirderInterParam, isIntersectBeam, isIntersectRfqPole, colStrTYTG, tmpTopFormula, isIntersectWall, isIntersectWall2, isIntersectWall3, col3DCheckId, countItem)
            ' Under 分段计算 the top and bottom girders' volumes and formulas are scaled by addNum.
            ' addNum is passed by value, so
            ' this method cannot change the caller's count.
            If ZJCCondition > 0 AndAlso CGSplitMethod.mode = "分段计算" Then
                tmpTopFormula = "(" & tmpTopFormula & "×" & addNum
                tmpTopVol *= addNum
            End If
        End If

        Dim tmpBottomFormula As String = ""
        Dim tmpBottomVol As Double = 0

        '计算下圈梁
        If bottomGirderInfo.zcheight > CGCondition Then
            tmpBottomVol += calcGirderVol(bottomGirderInfo, GirderInterParam, isIntersectBeam, isIntersectRfqPole, colStrTYTG, tmpBottomFormula, isIntersectWall, isIntersectWall2, isIntersectWall3, col3DCheckId, countItem)
            ' Uses the addNum passed in. For example, with addNum 2 a bottom volume of 0.05
            ' becomes 0.1.
            If ZJCCondition > 0 AndAlso CGSplitMethod.mode = "分段计算" Then
                tmpBottomFormula = "(" & tmpBottomFormula & "×" & addNum
                tmpBottomVol *= addNum
            End If
        End If

        ' Assigned, not added, so the caller's previous result is replaced by the sum of the two
        ' scaled parts.
        result = tmpTopVol + tmpBottomVol
        ' Uses the same labels as CalcRfqGirderVol, so over-height and normal girder formulas read
        ' alike apart from the scaling.
        formula = "1/2×压顶JLTO" & tmpTopFormula & "+压顶JLBO" & tmpBottomFormula & "m3"
    End Sub


End Class
