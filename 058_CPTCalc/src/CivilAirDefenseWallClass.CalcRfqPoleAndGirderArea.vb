' Computes areas for two paired sides, left and right poles or top and bottom girders, in a Revit
' model, plus a pole variant that depends on height. Each routine reads a rule list. For every
' rule entry it finds, it points a shared intersection holder either at a class-level element
' collection or at the subset that FilterIntersectElement reports against curEle, and it raises a
' hasInter flag when that subset is non-empty. The holder, the flags and the optional parameter
' collections then go to calcPoleArea, calcGirderArea or calcPoleCGArea once per side, left before
' right or top before bottom. The side results are summed into the ByRef result, and the side
' formulas are joined into the ByRef formula.
Imports Autodesk.Revit.DB

Partial Public Class CivilAirDefenseWallClass : Inherits BaseGraphy

#Region "变量"

#End Region

    ''' <summary>
    ''' Adds the left and right pole areas to result without clearing it first, so a caller can
    ''' accumulate across calls. hasInter starts False and turns True only when a filtered
    ''' collection comes back non-empty, or when the girder rule matches and isNotRect is True. When
    ''' arrRulePole is Nothing or empty, every holder field keeps its default, colGirderAndJCL and
    ''' colLJY stay Nothing, and hasInter stays False.
    ''' </summary>
    Private Sub CalcRfqPoleArea(leftPoleInfo As PoleCalcInfo, rightPoleInfo As PoleCalcInfo, holeSolid As Solid, wallSideFace As Face, arrRulePole As ArrayList, colRFQGirder As Collection, isNotRect As Boolean, colLJYParam As Collection, mbGirderCondition As Double, ByRef result As Double, ByRef formula As String, col3DCheckId As Collection, countItem As String)
        Dim interElem As New PoleAreaInterElem()
        Dim hasInter As Boolean = False
        Dim colGirderAndJCL As Collection = Nothing
        Dim colLJY As Collection = Nothing
        If arrRulePole IsNot Nothing AndAlso arrRulePole.Count > 0 Then
            ' Rules that hand over a whole class collection unfiltered (this one, and the wall,
            ' floor, landing and later JCL ones) do not set hasInter. The FilterIntersectElement
            ' branches, and the girder branch when isNotRect is True, can set it.
            If arrRulePole.Contains("") Then
                interElem.colInterPole = ColPole
            End If
            If arrRulePole.Contains("") Then
                ' A Nothing or empty reply from FilterIntersectElement leaves hasInter as it was.
                ' A hit in any single branch is enough to make it True for both sides.
                interElem.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterZD = FilterIntersectElement(curEle, ColZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterTWall = ColTWall
            End If
            If arrRulePole.Contains("") Then
                ' The girder rule passes both the class girders and the caller's colRFQGirder. A
                ' non-rectangular case forces hasInter True even when no element was found to
                ' intersect.
                interElem.colInterGirder = ColGirder
                interElem.colInterRFQGirder = colRFQGirder
                If isNotRect Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterBoard = ColFloor
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterStairsLanding = ColStairsLanding
            End If
            If arrRulePole.Contains("") Then
                ' This branch runs after the filtered JCL branch above. When both match,
                ' interElem.colInterJCL ends up as the full ColJCL rather than the filtered
                ' subset.
                interElem.colInterJCL = ColJCL
            End If
            ' AddTwoCollection runs after all rule tests, so it receives the final girder and JCL
            ' collections. Because it sits inside the rule-list check, it is not called when
            ' arrRulePole is Nothing or empty, and colGirderAndJCL then stays Nothing.
            AddTwoCollection(interElem.colInterGirder, interElem.colInterJCL, colGirderAndJCL)
            If arrRulePole.Contains("") Then
                ' colLJY is forwarded only when its rule matches; otherwise calcPoleArea receives
                ' Nothing.
                colLJY = colLJYParam
            End If
        End If
        Dim leftFormula As String = ""
        ' Both sides reuse the same interElem, hasInter and col3DCheckId. The left call runs
        ' first, so anything it adds to col3DCheckId is already present for the right call.
        result = result + calcPoleArea(leftPoleInfo, interElem, hasInter, mbGirderCondition, colGirderAndJCL, colLJY, holeSolid, wallSideFace, leftFormula, col3DCheckId, countItem)
        Dim rightFormula As String = ""
        result = result + calcPoleArea(rightPoleInfo, interElem, hasInter, mbGirderCondition, colGirderAndJCL, colLJY, holeSolid, wallSideFace, rightFormula, col3DCheckId, countItem)
        ' The side formulas are joined with fixed text pieces. formula is replaced rather than
        ' appended to, unlike result.
        formula = "" & leftFormula & "" & rightFormula & ""
    End Sub

    ''' <summary>
    ''' Girder counterpart that adds the top and bottom girder areas to result. hasInter starts True
    ''' here, so the intersection tests below cannot change what calcGirderArea receives, although
    ''' their filtered collections still reach it through interElem. Both info objects are written
    ''' to, so the caller sees their reset and rule-driven isSubGirder values after the call.
    ''' </summary>
    Private Sub CalcRFQGirderArea(topGirderInfo As GirderCalcInfo, bottomGirderInfo As GirderCalcInfo, holeSolid As Solid, wallSideFace As Face, arrRuleGirder As ArrayList, colRFQPole As Collection, colYXParam As Collection, colLJYParam As Collection, colTYTGParam As Collection, ByRef result As Double, ByRef formula As String, col3DCheckId As Collection, countItem As String)
        Dim interElem As New GirderModuleInterElem()
        Dim hasInter As Boolean = True
        Dim colTYTG As Collection = Nothing
        Dim colYX As Collection = Nothing
        Dim colLJY As Collection = Nothing
        Dim flagSubGirder As Boolean = False
        Dim flagRuleA As Boolean = False
        Dim flagRuleB As Boolean = False
        ' The sub-girder and sub-wall markers on both infos are cleared before the rules run, so
        ' values left from an earlier call cannot carry into this one.
        topGirderInfo.isSubGirder = False
        bottomGirderInfo.isSubGirder = False
        topGirderInfo.isSubTwall = False
        bottomGirderInfo.isSubTwall = False
        Dim subTWall1 As Boolean = False
        Dim subTWall2 As Boolean = False
        Dim subTWall3 As Boolean = False
        Dim subTWall4 As Boolean = False
        If arrRuleGirder IsNot Nothing AndAlso arrRuleGirder.Count > 0 Then
            If arrRuleGirder.Contains("") Then
                interElem.colInterPole = ColKQZ
                interElem.colInterRFQPole = colRFQPole
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterStairs = FilterIntersectElement(curEle, ColStairs, True)
                If interElem.colInterStairs IsNot Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                ' Four wall rules all point colInterTWall at the same ColTWall. calcGirderArea
                ' learns which of them matched only from the separate subTWall1 to subTWall4 flags
                ' passed alongside. The second flag is set when either of two entries is present.
                interElem.colInterTWall = ColTWall
                subTWall1 = True
            End If
            If arrRuleGirder.Contains("") OrElse arrRuleGirder.Contains("") Then
                interElem.colInterTWall = ColTWall
                subTWall2 = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterTWall = ColTWall
                subTWall3 = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterTWall = ColTWall
                subTWall4 = True
            End If
            If arrRuleGirder.Contains("") Then
                ' Three rules mark both girders as sub-girders and hand over ColGirder. Only the
                ' second of them also sets flagSubGirder, which calcGirderArea receives as its own
                ' argument.
                interElem.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterBoard = ColFloor
            End If
            If arrRuleGirder.Contains("") Then
                ' VB names are case-insensitive, so ColTYTG on the next line resolves to the local
                ' colTYTG just set from colTYTGParam. The same holds for ColYX and ColLJY below.
                colTYTG = colTYTGParam
                interElem.colInterTYTG = ColTYTG
            End If
            If arrRuleGirder.Contains("") Then
                ' flagRuleA and flagRuleB carry only the fact that their rule matched; no
                ' collection goes with them.
                flagRuleA = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
                flagSubGirder = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterGirder1 = ColGirder
                topGirderInfo.isSubGirder = True
                bottomGirderInfo.isSubGirder = True
            End If
            If arrRuleGirder.Contains("") Then
                flagRuleB = True
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterStairsLanding = ColStairsLanding
            End If
            If arrRuleGirder.Contains("") Then
                colYX = colYXParam
                interElem.colInterYX = ColYX
            End If
            If arrRuleGirder.Contains("") Then
                colLJY = colLJYParam
                interElem.colInterLJY = ColLJY
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterYP = ColYP
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRuleGirder.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
        End If
        Dim topFormula As String = ""
        ' Top runs before bottom, and both share interElem, the four wall flags, the rule flags
        ' and the optional parameter collections. Unlike the pole methods, countItem is not passed
        ' on.
        result = result + calcGirderArea(topGirderInfo, subTWall1, subTWall2, subTWall3, subTWall4, interElem, holeSolid, wallSideFace, hasInter, flagSubGirder, flagRuleA, flagRuleB, colTYTG, colYX, colLJY, topFormula, col3DCheckId)
        Dim bottomFormula As String = ""
        result = result + calcGirderArea(bottomGirderInfo, subTWall1, subTWall2, subTWall3, subTWall4, interElem, holeSolid, wallSideFace, hasInter, flagSubGirder, flagRuleA, flagRuleB, colTYTG, colYX, colLJY, bottomFormula, col3DCheckId)
        ' formula is overwritten with the joined top and bottom formulas, while result keeps
        ' accumulating.
        formula = "" & topFormula & "" & bottomFormula & ""
    End Sub

    ''' <summary>
    ''' Height-dependent pole variant. Each side is counted only when it is taller than
    ''' PubModule.CGCondition, and its area may be multiplied by a floor count from GetAddfloor.
    ''' Unlike CalcRfqPoleArea, it overwrites result with leftArea + rightArea, appends to remark,
    ''' and returns addNum to the caller.
    ''' </summary>
    Private Sub CalcRfqPoleCGArea(leftPoleInfo As PoleCalcInfo, rightPoleInfo As PoleCalcInfo, holeSolid As Solid, wallSideFace As Face, arrRulePole As ArrayList, colRFQGirder As Collection, isNotRect As Boolean, colLJYParam As Collection, mbGirderCondition As Double, cgAreaMethod As CptLib.CalcMethod, cgAddFloorMethod As CptLib.CalcMethod, cgSplitMethod As CptLib.CalcMethod, ByRef result As Double, ByRef formula As String, ByRef remark As String, ByRef addNum As Integer, col3DCheckId As Collection, countItem As String)
        Dim cgCondition As Double = 0
        Dim isCGCalc As Boolean = False
        ' When the area mode matches this entry, calcPoleCGArea gets a zero condition and isCGCalc
        ' False; any other mode takes PubModule.CGCondition. That value is read here, before
        ' GetJLCGZJCCondition runs below, so it is whatever PubModule.CGCondition held on entry.
        If cgAreaMethod.mode = "" Then
            cgCondition = 0
            isCGCalc = False
        Else
            cgCondition = PubModule.CGCondition
            isCGCalc = True
        End If
        Dim interElem As New PoleAreaInterElem()
        Dim hasInter As Boolean = False
        Dim colGirderAndJCL As Collection = Nothing
        Dim colLJY As Collection = Nothing
        ' The rule-driven setup matches CalcRfqPoleArea step for step, including the later
        ' unfiltered JCL assignment and the AddTwoCollection call into colGirderAndJCL.
        If arrRulePole IsNot Nothing AndAlso arrRulePole.Count > 0 Then
            If arrRulePole.Contains("") Then
                interElem.colInterPole = ColPole
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterZM = FilterIntersectElement(curEle, ColZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, ColMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, ColDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, ColJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, ColJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, ColTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterZD = FilterIntersectElement(curEle, ColZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, ColSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterTWall = ColTWall
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterGirder = ColGirder
                interElem.colInterRFQGirder = colRFQGirder
                If isNotRect Then
                    hasInter = True
                End If
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterBoard = ColFloor
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterStairsLanding = ColStairsLanding
            End If
            If arrRulePole.Contains("") Then
                interElem.colInterJCL = ColJCL
            End If
            AddTwoCollection(interElem.colInterGirder, interElem.colInterJCL, colGirderAndJCL)
            If arrRulePole.Contains("") Then
                colLJY = colLJYParam
            End If
        End If
        ' addNum is reset before GetAddfloor is given it. When ZJCCondition is not positive,
        ' GetAddfloor is skipped and the caller gets 0.
        addNum = 0
        ' The conditions are looked up from the left pole's upHeight only, and the right pole is
        ' then judged against the same PubModule.CGCondition and ZJCCondition. The height tests
        ' below read PubModule.CGCondition after this call, not the cgCondition captured above.
        BaseGraphy.GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, leftPoleInfo.upHeight, PubModule.CGCondition, PubModule.ZJCCondition)
        If PubModule.ZJCCondition > 0 Then
            ' GetAddfloor receives the height and condition through CInt, which rounds to the
            ' nearest integer with ties going to even. For example, 2999.5 becomes 3000 and 2998.5
            ' becomes 2998.
            remark = remark & GetAddfloor(CInt(leftPoleInfo.height), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, addNum) & ""
        End If
        Dim leftFormula As String = ""
        Dim leftArea As Double = 0
        ' The test is strict. With a CGCondition of 3000, a pole of height 3000 is skipped and
        ' keeps area 0 and an empty formula, while a pole of 3000.1 is calculated.
        If leftPoleInfo.height > PubModule.CGCondition Then
            leftArea += calcPoleCGArea(leftPoleInfo, interElem, hasInter, mbGirderCondition, cgCondition, isCGCalc, colGirderAndJCL, colLJY, holeSolid, wallSideFace, leftFormula, col3DCheckId, countItem)
            ' When cgSplitMethod.mode matches this entry, the side's area is scaled by addNum and
            ' the count is appended to its formula. For example, an area of 2.4 with addNum 3
            ' becomes 7.2. If addNum is still 0 at this point, the side contributes 0.
            If PubModule.ZJCCondition > 0 AndAlso cgSplitMethod.mode = "" Then
                leftFormula = "" & leftFormula & "" & addNum
                leftArea *= addNum
            End If
        End If
        Dim rightFormula As String = ""
        Dim rightArea As Double = 0
        ' The right side uses the same height gate and the same addNum scaling as the left side.
        If rightPoleInfo.height > PubModule.CGCondition Then
            rightArea += calcPoleCGArea(rightPoleInfo, interElem, hasInter, mbGirderCondition, cgCondition, isCGCalc, colGirderAndJCL, colLJY, holeSolid, wallSideFace, rightFormula, col3DCheckId, countItem)
            If PubModule.ZJCCondition > 0 AndAlso cgSplitMethod.mode = "" Then
                rightFormula = "" & rightFormula & "" & addNum
                rightArea *= addNum
            End If
        End If
        ' result is assigned here rather than added to, so any value the caller passed in is
        ' discarded.
        result = leftArea + rightArea
        formula = "" & leftFormula & "" & rightFormula & ""
    End Sub

End Class
