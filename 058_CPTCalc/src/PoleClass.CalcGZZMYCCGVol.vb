' Computes one volume quantity for a single column-like element and writes the result, its written
' formula, a remark and a characteristic into calcResult. The rule list arrRule selects which
' neighbouring element collections take part in deductions. If the height is above the condition
' value, the volume is found in one of three ways: delegation to CalcGZZMYCSplitCGVol, Boolean
' solid subtraction through GetPoleSubVol, or the wall and board helpers. The gross volume and
' every deduction are kept in mm³ and converted to m³ only in the formula and the result.
' colRuleCheck is filled along the way and handed to GetDedectionsCheckContent at each exit that
' produces a result.
Imports CadLib
Imports CadLib.CadEntity
Imports CadLib.SymbolClass
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events
Imports CPTCalc.StrPartDefine
Imports CadLib.CommandClass
Imports CadLib.SearchClass
Imports RevitGeometryLib
Imports Autodesk.Revit.UI
Imports BaseControlLib.ConstDefine
Imports CadLib.CADFilter
Imports CptLib
Imports RevitLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    '板构件

    ''' <summary>
    ''' 计算构造柱芒作套筋等体积
    ''' </summary>
    Private Sub CalcGZZMYCCGVol(elem As Element, GZZSolid As Solid, poleAreaGraphy As GraphicsBlock, colGZZMYCParam As Collection, poleVol As Double, cgpoleVol As Double, zcHeight As Double, arrRule As ArrayList,
                 CGVolMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, isReal As Boolean, ByRef calcResult As CalcResult, countItem As String, characteristic As String)
        ' This mode produces no result at all, so calcResult is left untouched and
        ' GetDedectionsCheckContent is never reached for it.
        If CGVolMethod.mode = "按周长+墙+板计算" Then
            Exit Sub
        End If
        ' Every deduction starts at zero and stays zero unless the chosen branch sets it, so the
        ' final subtraction can always use the full list. In the solid branch, interYZQVol,
        ' interYZNEQVol, interYZBVol and interOtherVol are never assigned and remain 0.
        Dim poleVolume As Double = 0
        Dim interZMVol As Double = 0
        Dim interZDVol As Double = 0
        Dim interPoleVol As Double = 0
        Dim interYZZVol As Double = 0
        Dim interYZLVol As Double = 0
        Dim interYZQVol As Double = 0
        Dim interYZNEQVol As Double = 0
        Dim interYZBVol As Double = 0
        Dim interBoardVol As Double = 0
        Dim interTWallVol As Double = 0
        Dim interGirderVol As Double = 0
        Dim interOtherVol As Double = 0
        Dim interDLJCVol As Double = 0
        Dim interMTJVol As Double = 0
        Dim interTXJCVol As Double = 0
        Dim interJCLVol As Double = 0
        Dim interJSJVol As Double = 0
        Dim interSBJCVol As Double = 0
        Dim interMCDVol As Double = 0
        Dim interQLVol As Double = 0
        ' Holds the collections of elements that are to be subtracted; it is filled by the rule
        ' checks below and read by whichever calculation branch runs.
        Dim PoleVolInterElem As PoleVolInterElem = New PoleVolInterElem()
        ' Set to True when certain rule-selected collections are non-empty, such as the
        ' FilterIntersectElement results or the YZYTB, YZKTB and YZLT collections. Either that or
        ' isReal sends the calculation down the solid-subtraction path.
        Dim hasOpenCut As Boolean = False
        Dim isCutPoleBottom As Boolean = False
        ' Threshold compared with zcHeight; the volume is only calculated when zcHeight is
        ' strictly greater than it.
        Dim condition As Double = 0
        Dim poleVolumeT As Double = 0
        ' Passed to GetPoleBoardAver and to the split calculation; the two rules that set
        ' colInterQL decide its value.
        Dim cgPAIsJk As Boolean = True
        '检查与构件之间的扣减
        Dim colRuleCheck As New Collection
        ' Tells the wall and board helpers whether the condition value applies to their
        ' deductions.
        Dim IsContainRule As Boolean = False

        ' With "不按条件值计算", the threshold is 0 and the gross volume falls back to poleVol. Any other
        ' mode uses PubModule.CGCondition and cgpoleVol. For example, with a CGCondition of 300
        ' and a zcHeight of 250, nothing is calculated in the later height check.
        If CGVolMethod.mode = "不按条件值计算" Then
            condition = 0
            poleVolumeT = poleVol
            IsContainRule = False
        Else
            condition = PubModule.CGCondition
            poleVolumeT = cgpoleVol
            IsContainRule = True
        End If
        ' An empty or missing rule list leaves every deduction collection unset, so only the gross
        ' volume can reach the result.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("体积_按柱墙体积") Then
                ' FilterIntersectElement narrows colZM down to elements meeting curEle. The same
                ' filter-then-flag pattern repeats for the following rules up to the
                ' equipment-foundation rule.
                PoleVolInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not PoleVolInterElem.colInterZM Is Nothing AndAlso PoleVolInterElem.colInterZM.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按柱垛体积") Then
                PoleVolInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not PoleVolInterElem.colInterZD Is Nothing AndAlso PoleVolInterElem.colInterZD.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按梁垫体积") Then
                PoleVolInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not PoleVolInterElem.colInterMTJ Is Nothing AndAlso PoleVolInterElem.colInterMTJ.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            ' Either of the two rule names selects the same DLJC collection, so listing both has
            ' the same effect as listing one.
            If arrRule.Contains("体积_按独立基础面积") OrElse arrRule.Contains("体积_按独基面积") Then
                PoleVolInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not PoleVolInterElem.colInterDLJC Is Nothing AndAlso PoleVolInterElem.colInterDLJC.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按基础梁面积") Then
                PoleVolInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not PoleVolInterElem.colInterJCL Is Nothing AndAlso PoleVolInterElem.colInterJCL.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按筋脚线体积") Then
                PoleVolInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not PoleVolInterElem.colInterJSJ Is Nothing AndAlso PoleVolInterElem.colInterJSJ.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            ' Both rule names feed the TXJC collection.
            If arrRule.Contains("体积_按砖胎膜面积") OrElse arrRule.Contains("体积_按搁置面积") Then
                PoleVolInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not PoleVolInterElem.colInterTXJC Is Nothing AndAlso PoleVolInterElem.colInterTXJC.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按设备基础面积") Then
                PoleVolInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not PoleVolInterElem.colInterSBJC Is Nothing AndAlso PoleVolInterElem.colInterSBJC.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            '体积_按扣结构墙体积
            If arrRule.Contains("体积_按扣结构墙体积") Then
                ' From here on, the whole member collection is assigned without intersection
                ' filtering, and these rules do not set hasOpenCut.
                PoleVolInterElem.colInterTWall = colTwall
            End If
            '体积_按结构梁体积
            If arrRule.Contains("体积_按结构梁体积") Then
                PoleVolInterElem.colInterGirder = colGirder
                PoleVolInterElem.listInterRFQGirder = colRFQGirder
            End If
            '体积_按板体积
            If arrRule.Contains("体积_按板体积") Then
                PoleVolInterElem.colInterBoard = colFloor
            End If
            '体积_按模出底部体积
            If arrRule.Contains("体积_按模出底部体积") Then
                PoleVolInterElem.colInterMCD = colMCD
            End If
            ' Both this rule and the next assign colQl. Only cgPAIsJk differs between them, and
            ' because the next check runs later, it wins when both rules are present, leaving
            ' cgPAIsJk True.
            If arrRule.Contains("体积_按防火墙体积") Then
                PoleVolInterElem.colInterQL = colQl
                cgPAIsJk = False
            End If
            If arrRule.Contains("体积_按强弱") Then
                PoleVolInterElem.colInterQL = colQl
                cgPAIsJk = True
            End If

            If arrRule.Contains("体积_按砖胎膜体积") Then
                PoleVolInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("体积_按砖垫层体积") Then
                PoleVolInterElem.colInterYZL = colYZL
            End If
            ' Both this rule and the next target colInterYZQ through CopyCollection. That
            ' collection is what the wall helper later receives as its YZQ input.
            If arrRule.Contains("体积_按圈梁体积") Then
                CopyCollection(colYZQ, PoleVolInterElem.colInterYZQ)
            End If
            If arrRule.Contains("体积_按女儿墙体积") Then
                CopyCollection(colYZNEQ, PoleVolInterElem.colInterYZQ)
            End If
            If arrRule.Contains("体积_按砖胎膜 不含后浇部分体积") Then
                PoleVolInterElem.colInterYZB = colYZB
            End If
            ' This rule and the next two take whole collections, but, unlike the earlier
            ' whole-collection rules, a non-empty collection also sets hasOpenCut.
            If arrRule.Contains("体积_按榆梁体积") Then
                PoleVolInterElem.colInterYZYTB = colYZYTB
                If Not PoleVolInterElem.colInterYZYTB Is Nothing AndAlso PoleVolInterElem.colInterYZYTB.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按坎台体积") Then
                PoleVolInterElem.colInterYZKTB = colYZKTB
                If Not PoleVolInterElem.colInterYZKTB Is Nothing AndAlso PoleVolInterElem.colInterYZKTB.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
            If arrRule.Contains("体积_按楼梯台体积") Then
                PoleVolInterElem.colInterYZLT = colYZLT
                If Not PoleVolInterElem.colInterYZLT Is Nothing AndAlso PoleVolInterElem.colInterYZLT.Count > 0 Then
                    hasOpenCut = True
                End If
            End If
        End If

        ' Heights at or below the threshold skip every volume calculation, so poleVolume and all
        ' deductions stay 0.
        If zcHeight > condition Then
            ' The split mode hands the whole job, including writing calcResult, to
            ' CalcGZZMYCSplitCGVol and returns without building a formula here.
            If CGVolMethod.mode = "有开间按剪力墙应扣减部分单独计算" Then
                CalcGZZMYCSplitCGVol(elem, GZZSolid, poleAreaGraphy, colGZZMYCParam, zcHeight, hasOpenCut, isCutPoleBottom, cgPAIsJk, PoleVolInterElem, CGVolMethod,
                     CGAddFloorMethod, CGSplitMethod, isReal, calcResult, countItem, characteristic)
                Exit Sub
            End If
            ' The solid path subtracts actual geometry and is used whenever an opening-type
            ' deduction exists or isReal is requested. Otherwise, the wall and board helpers
            ' supply the deductions.
            If hasOpenCut OrElse isReal Then
                Dim modSolid As Solid = GZZSolid
                ' Revit works internally in feet, so the plane height is a millimetre sum divided
                ' by 304.8. For example, a zcDownHeight of 0 and a condition of 304.8 place the
                ' plane at 1 ft.
                If CGVolMethod.mode = "有开间不按剪力墙做" Then
                    '截取下部原始标高+条件值以上部分
                    Dim plane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                    ' CutWithHalfSpace keeps the part of the solid on the positive side of the
                    ' plane, and because the normal points up, that part is everything above the
                    ' plane height.
                    modSolid = BooleanOperationsUtils.CutWithHalfSpace(GZZSolid, plane)
                End If
                ' Column collections are added only on this path, so GetPoleSubVol can also
                ' subtract column overlaps.
                PoleVolInterElem.colInterPole = colPole
                PoleVolInterElem.listInterRFQPole = colRFQPole
                ' GetPoleSubVol receives the possibly trimmed solid, so every deduction it returns
                ' relates to the same geometry as poleVolume.
                Dim CGPresult As PoleVolInfo = GetPoleSubVol(modSolid, isCutPoleBottom, PoleVolInterElem, colRuleCheck, countItem)
                ' The volume is converted from cubic feet to mm³. For example, 1 ft³ becomes
                ' 304.8³ = 28,316,846.592 mm³, which the later division by 1000³ turns into about
                ' 0.0283 m³.
                poleVolume = modSolid.Volume * 304.8 * 304.8 * 304.8
                interZDVol = CGPresult.InterZDVol
                interMTJVol = CGPresult.InterMTJVol
                interDLJCVol = CGPresult.InterDLJCVol
                interJCLVol = CGPresult.InterJCLVol
                interJSJVol = CGPresult.InterJSJVol
                interTXJCVol = CGPresult.InterTXJCVol
                interSBJCVol = CGPresult.InterSBJCVol
                interZMVol = CGPresult.InterZMVol
                interPoleVol = CGPresult.InterPoleVol
                interGirderVol = CGPresult.InterGirderVol
                interBoardVol = CGPresult.InterBoardVol
                interTWallVol = CGPresult.InterTWallVol
                interMCDVol = CGPresult.InterMCDVol
                interQLVol = CGPresult.InterQLVol
                interYZZVol = CGPresult.InterYZZVol
                interYZLVol = CGPresult.InterYZLVol
            Else
                ' This list starts as Nothing and is passed first to the wall helper and then to
                ' the board helper, which lets the two calls share the hole elements.
                Dim colInterEle_Hole As List(Of OverObjClass) = Nothing
                interTWallVol = 0
                ' The wall helper returns its volumes through the YZZ, YZL, YZQ, TWall, YZB and
                ' YZNEQ output arguments and adds entries to colRuleCheck.
                GetGZZMYCWallVolume(curEle, colGZZMYCParam, PoleVolInterElem.colInterYZZ, PoleVolInterElem.colInterYZL, PoleVolInterElem.colInterYZQ, PoleVolInterElem.colInterTWall,
                                    IsContainRule, condition, colInterEle_Hole, interYZZVol, interYZLVol, interYZQVol, interTWallVol, colRuleCheck, interYZBVol, PoleVolInterElem.colInterYZB, interYZNEQVol)
                ' The board helper supplies the board, girder, other, MCD, column and QL
                ' deductions. cgPAIsJk and the shared hole list control how it works.
                GetPoleBoardAver(curEle, poleAreaGraphy, cgPAIsJk, colGZZMYCParam, PoleVolInterElem.colInterBoard, PoleVolInterElem.colInterGirder, PoleVolInterElem.listInterRFQGirder, colPole, PoleVolInterElem.colInterMCD,
                                 PoleVolInterElem.colInterQL, colInterEle_Hole, IsContainRule, condition, interBoardVol, interGirderVol, interOtherVol, interMCDVol, interPoleVol, interQLVol, colRuleCheck)
                ' On this path, the gross volume is the value chosen by the condition mode, not a
                ' value measured from the solid.
                poleVolume = poleVolumeT
            End If
        End If
        ' Added-floor count. It stays 0 unless GetAddfloor is called.
        Dim SAddFloor As Integer = 0
        ' For this rule name, the formula and result are always written, even when the height
        ' check failed and every volume is 0. The method returns here without reaching the shared
        ' ending below.
        If PubModule.curCalcRuleName.Contains("构造柱芒钉长度") Then
            ' GetAddfloor fills SAddFloor by reference and returns remark text; it only runs when
            ' the height exceeds CGCondition and ZJCCondition is positive.
            If zcHeight > PubModule.CGCondition AndAlso PubModule.ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, SAddFloor) + ";"
                calcResult.characteristic = characteristic + "增加层层数：" & SAddFloor & ";"
            End If
            ' Each term divides by 1000 three times to turn mm³ into m³ for display.
            calcResult.formula = "构造柱芒钉长度=（总结构体积(m³)=" & CTDbl(poleVolume / 1000 / 1000 / 1000) &
                    " -外墙体积(m³)=" & CTDbl(interYZZVol / 1000 / 1000 / 1000) &
                 " -圈梁体积(m³)=" & CTDbl(interYZLVol / 1000 / 1000 / 1000) &
                 " -其它砖体外扣体积(m³)=" & CTDbl(interYZQVol / 1000 / 1000 / 1000) &
                 " -女儿墙体积(m³)=" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) &
                 " -砖胎膜不含后浇部分体积(m³)=" & CTDbl(interYZBVol / 1000 / 1000 / 1000) &
                 " -柱垛体积(m³)=" & CTDbl(interZDVol / 1000 / 1000 / 1000) &
                 " -梁垫体积(m³)=" & CTDbl(interMTJVol / 1000 / 1000 / 1000) &
                 " -砖胎膜体积(m³)=" & CTDbl(interDLJCVol / 1000 / 1000 / 1000) &
                 " -基础梁体积(m³)=" & CTDbl(interTXJCVol / 1000 / 1000 / 1000) &
                 " -筋脚线体积(m³)=" & CTDbl(interJCLVol / 1000 / 1000 / 1000) &
                 " -砖胎膜体积(m³)=" & CTDbl(interJSJVol / 1000 / 1000 / 1000) &
                 " -搁置体积(m³)=" & CTDbl(interSBJCVol / 1000 / 1000 / 1000) &
                 " -柱芒扣结构柱体积(m³)=" & CTDbl(interZMVol / 1000 / 1000 / 1000) &
                 " -扣结构墙体积(m³)=" & CTDbl(interTWallVol / 1000 / 1000 / 1000) &
                 " -扣梁体积(m³)=" & CTDbl(interGirderVol / 1000 / 1000 / 1000) &
                 " -扣其它体积(m³)=" & CTDbl(interOtherVol / 1000 / 1000 / 1000) &
                 " -扣板体积(m³)=" & CTDbl(interBoardVol / 1000 / 1000 / 1000) &
                 " -扣模出底部体积(m³)=" & CTDbl(interMCDVol / 1000 / 1000 / 1000) &
                 " -扣柱体积(m³)=" & CTDbl(interPoleVol / 1000 / 1000 / 1000) &
                 " -扣包含过梁、构造柱、墙垛等体积(m³)" & CTDbl(interQLVol / 1000 / 1000 / 1000)
            ' The net volume is the gross volume minus all twenty deductions, converted from mm³
            ' to m³.
            calcResult.result = (poleVolume - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interYZNEQVol - interZMVol - interZDVol - interTWallVol - interGirderVol - interOtherVol - interBoardVol - interMCDVol - interPoleVol - interQLVol - interMTJVol - interDLJCVol - interTXJCVol - interJCLVol - interJSJVol - interSBJCVol) / 1000 / 1000 / 1000
            ' This checks CGSplitMethod, not CGVolMethod, so the scaling depends on a separate
            ' setting.
            If CGSplitMethod.mode = "有开间不按剪力墙做" Then
                calcResult.formula = calcResult.formula + "；算式中““砖模体积””为扣除分割体积后的砖模体积" & SAddFloor
                ' The result is scaled by the added-floor count. If GetAddfloor was not called,
                ' SAddFloor is still 0 and the result becomes 0.
                calcResult.result *= SAddFloor
            End If
            ' The deduction-check content is built from the entries that the volume helpers added
            ' to colRuleCheck.
            GetDedectionsCheckContent(curEle, colRuleCheck, MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If
        ' For all other rule names, the formula and result are only written when the height
        ' exceeds the threshold; otherwise, calcResult keeps its earlier formula and result.
        If zcHeight > condition Then
            ' Unlike the branch above, this one does not also require zcHeight to exceed
            ' PubModule.CGCondition; it relies only on the outer check against condition, which is
            ' 0 in the "不按条件值计算" mode.
            If PubModule.ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, SAddFloor) + ";"
                calcResult.characteristic = characteristic + "增加层层数：" & SAddFloor & ";"
            End If
            calcResult.formula = "构造柱芒钉长度=（总结构体积(m³)=" & CTDbl(poleVolume / 1000 / 1000 / 1000) &
                    " -外墙体积(m³)=" & CTDbl(interYZZVol / 1000 / 1000 / 1000) &
                 " -圈梁体积(m³)=" & CTDbl(interYZLVol / 1000 / 1000 / 1000) &
                 " -其它砖体外扣体积(m³)=" & CTDbl(interYZQVol / 1000 / 1000 / 1000) &
                 " -女儿墙体积(m³)=" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) &
                 " -砖胎膜不含后浇部分体积(m³)=" & CTDbl(interYZBVol / 1000 / 1000 / 1000) &
                 " -柱垛体积(m³)=" & CTDbl(interZDVol / 1000 / 1000 / 1000) &
                 " -梁垫体积(m³)=" & CTDbl(interMTJVol / 1000 / 1000 / 1000) &
                 " -砖胎膜体积(m³)=" & CTDbl(interDLJCVol / 1000 / 1000 / 1000) &
                 " -基础梁体积(m³)=" & CTDbl(interTXJCVol / 1000 / 1000 / 1000) &
                 " -筋脚线体积(m³)=" & CTDbl(interJCLVol / 1000 / 1000 / 1000) &
                 " -砖胎膜体积(m³)=" & CTDbl(interJSJVol / 1000 / 1000 / 1000) &
                 " -搁置体积(m³)=" & CTDbl(interSBJCVol / 1000 / 1000 / 1000) &
                 " -柱芒扣结构柱体积(m³)=" & CTDbl(interZMVol / 1000 / 1000 / 1000) &
                " -扣结构墙体积(m³)=" & CTDbl(interTWallVol / 1000 / 1000 / 1000) &
                " -扣梁体积(m³)=" & CTDbl(interGirderVol / 1000 / 1000 / 1000) &
                " -扣其它体积(m³)=" & CTDbl(interOtherVol / 1000 / 1000 / 1000) &
                " -扣板体积(m³)=" & CTDbl(interBoardVol / 1000 / 1000 / 1000) &
                 " -扣模出底部体积(m³)=" & CTDbl(interMCDVol / 1000 / 1000 / 1000) &
                " -扣柱体积(m³)=" & CTDbl(interPoleVol / 1000 / 1000 / 1000) &
                    " -扣包含过梁、构造柱、墙垛等体积(m³)" & CTDbl(interQLVol / 1000 / 1000 / 1000)
            ' This uses the same net-volume subtraction as the rule-name branch, in mm³ converted
            ' to m³.
            calcResult.result = (poleVolume - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interYZNEQVol - interZMVol - interZDVol - interTWallVol - interGirderVol - interOtherVol - interBoardVol - interMCDVol - interPoleVol - interQLVol - interMTJVol - interDLJCVol - interTXJCVol - interJCLVol - interJSJVol - interSBJCVol) / 1000 / 1000 / 1000
            ' As above, when SAddFloor was never set, multiplying by it gives a result of 0.
            If CGSplitMethod.mode = "有开间不按剪力墙做" Then
                calcResult.formula = calcResult.formula + "；算式中““砖模体积””为扣除分割体积后的砖模体积" & SAddFloor
                calcResult.result *= SAddFloor
            End If
        End If
        ' Runs for every path that did not exit earlier, including when the height check failed,
        ' so the check content is always attached.
        GetDedectionsCheckContent(curEle, colRuleCheck, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
