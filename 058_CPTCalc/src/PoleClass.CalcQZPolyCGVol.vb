' Computes a volume-type quantity for the current pole element (`curEle`) and writes the formula
' text, the numeric result, a remark and a characteristic into the `ByRef` `calcResult`. The rule
' names in `arrRule` decide which collections of intersecting elements go into a
' `PoleVolInterElem`, and whether `delBoard` is raised. `CGVolMethod.mode` then picks one of three
' paths. The first is a plain area × height formula for the "砼柱模板含柱帽上翻" rule. The second hands off
' to `CalcQZSplitCGVol` for "无柱帽". The third subtracts intersecting sub-volumes from either area ×
' height or a cut solid's volume. Lengths are in millimetres, so volumes are divided by 1000³ to
' reach cubic metres. Revit feet are converted with 304.8.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib.FileOper
Imports CADLib
Imports CptLib
Imports CPTCalc.PoleCalcClass
Imports ElevationLib
Imports GraphicsMathLib.UnitTransform
Imports CommonLib
Imports ComponentLib
Imports ComponentProp
Imports GraphicsMathLib
Imports RevitLib
Imports CptLib.RevitLib


Partial Public Class PoleClass
    Inherits BaseGraphy

    Private Sub CalcQZPolyCGVol(elem As Element, cursolid As Solid, area As Double, zcHeight As Double, arrRule As ArrayList,
    CGVolMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod, curXGAreaObj As GraphicsBlock,
    thickestBoardPly As Double, ByRef calcResult As CalcResult, ByVal countItem As String,
    ByVal characteristic As String)
        ' The default height is the difference of the fields `upheight` and `zcDownHeight`. It is
        ' an `Integer`, so the fractional millimetres of any source value are lost.
        Dim calcheight As Integer = upheight - zcDownHeight
        ' When `IsHaveCTDownPiller` is true, the height is instead taken from the absolute up/down
        ' heights of `curEle`. `CInt` rounds each one to the nearest whole millimetre before they
        ' are subtracted.
        If IsHaveCTDownPiller(m_Doc, m_app, curEle) = True Then
            Dim upheightdouble As Double = 0, downheightdouble As Double = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_Doc, curEle, upheightdouble, downheightdouble)
            Dim absDownHeight = CInt(downheightdouble)
            Dim absUpHeight = CInt(upheightdouble)
            calcheight = absUpHeight - absDownHeight
        End If

        ' For the "集中梁成形条件" mode nothing below runs, and `calcResult` comes back exactly as it was
        ' passed in.
        If CGVolMethod.mode <> "集中梁成形条件" Then
            ' `CGCondition` and `ZJCCondition` are read after this call, both as deducted heights
            ' and as thresholds, so this call has to stay first.
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            Dim interObjs As PoleVolInterElem = New PoleVolInterElem
            Dim pHangingboardArea As GraphicsBlock = Nothing
            Dim hangingboardAreaValue As Double = 0.0
            Dim delBoard As Boolean = False
            Dim cHasCalcInterObjs As Boolean = False
            Dim thickBoardThick As Double = 0.0
            Dim tmpTpyye As Double = 0.0
            Dim colField = New Collection
            ' `tmpTpyye` is the height taken off `calcheight` in the area × height formulas. It is
            ' 0 for "无柱帽" and `CGCondition` for every other mode.
            If CGVolMethod.mode = "无柱帽" Then
                tmpTpyye = 0
            Else
                tmpTpyye = CGCondition
            End If
            ' With a `Nothing` or empty `arrRule`, every intersection collection stays unset,
            ' `delBoard` and `cHasCalcInterObjs` stay `False`, and `pHangingboardArea` stays
            ' `Nothing`.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                ' Only this rule sets `cHasCalcInterObjs` and `pHangingboardArea`. Here
                ' `isNotStanderXG` alone is enough to raise `delBoard`, even when no intersecting
                ' element is found.
                If arrRule.Contains("相交墙面") Then
                    cHasCalcInterObjs = True
                    pHangingboardArea = curXGAreaObj
                    interObjs.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    If isNotStanderXG = True OrElse (interObjs.colInterXG IsNot Nothing AndAlso interObjs.colInterXG.Count > 0) Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("相交框梁") Then
                    interObjs.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If interObjs.colInterZM IsNot Nothing AndAlso interObjs.colInterZM.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("相交圈梁") Then
                    interObjs.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If interObjs.colInterZD IsNot Nothing AndAlso interObjs.colInterZD.Count > 0 Then
                        delBoard = True
                    End If
                End If
                ' The floor collection is taken whole, without `FilterIntersectElement`.
                ' `thickestBoardPly` is kept only here, so with no "平板" rule the first branch
                ' deducts zero thickness.
                If arrRule.Contains("平板") Then
                    interObjs.colInterBoard = colFloor
                    thickBoardThick = thickestBoardPly
                End If
                ' Each filtered rule follows the same pattern: keep the elements that
                ' `FilterIntersectElement` returns for `curEle`, and raise `delBoard` when that
                ' result is non-empty.
                If arrRule.Contains("美纹筋") Then
                    interObjs.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If interObjs.colInterMTJ IsNot Nothing AndAlso interObjs.colInterMTJ.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("墙柱钉梁加筋（一）") OrElse arrRule.Contains("墙柱钉梁加筋（二）") Then
                    interObjs.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If interObjs.colInterDLJC IsNot Nothing AndAlso interObjs.colInterDLJC.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("单侧加肋") Then
                    interObjs.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If interObjs.colInterJSJ IsNot Nothing AndAlso interObjs.colInterJSJ.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("加C龙骨") Then
                    interObjs.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If interObjs.colInterJCL IsNot Nothing AndAlso interObjs.colInterJCL.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("木砖加筋（一）") OrElse arrRule.Contains("木砖加筋（二）") Then
                    interObjs.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If interObjs.colInterTXJC IsNot Nothing AndAlso interObjs.colInterTXJC.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("SB加筋") Then
                    interObjs.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If interObjs.colInterSBJC IsNot Nothing AndAlso interObjs.colInterSBJC.Count > 0 Then
                        delBoard = True
                    End If
                End If
                ' The "墙体", "圆柱帽", "圆梁" and "圆包" rules assign the shared collections unfiltered
                ' and never change `delBoard`.
                If arrRule.Contains("墙体") Then
                    interObjs.colInterPole = colKQPole1
                End If
                If arrRule.Contains("圆柱帽") Then
                    interObjs.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("圆梁") Then
                    interObjs.colInterYZL = colYZL
                End If
                ' The "3级" and "非3级" rules both fill `interObjs.colInterYZQ`, from `colYZQ` and
                ' `colYZNEQ` respectively.
                If arrRule.Contains("圆弧型钢丝网（3级）") Then
                    CopyCollection(colYZQ, interObjs.colInterYZQ)
                End If
                If arrRule.Contains("圆弧型钢丝网（非3级）") Then
                    CopyCollection(colYZNEQ, interObjs.colInterYZQ)
                End If
                If arrRule.Contains("圆包") Then
                    interObjs.colInterYZB = colYZB
                End If
                ' The three "圆弧型钢丝网" shape rules assign their collections unfiltered, yet still
                ' raise `delBoard` whenever the collection has any element.
                If arrRule.Contains("圆弧型钢丝网（圆梁型）") Then
                    interObjs.colInterYZYTB = colYZYTB
                    If interObjs.colInterYZYTB IsNot Nothing AndAlso interObjs.colInterYZYTB.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("圆弧型钢丝网（矩梁型）") Then
                    interObjs.colInterYZKTB = colYZKTB
                    If interObjs.colInterYZKTB IsNot Nothing AndAlso interObjs.colInterYZKTB.Count > 0 Then
                        delBoard = True
                    End If
                End If
                If arrRule.Contains("圆弧型钢丝网（L型）") Then
                    interObjs.colInterYZLT = colYZLT
                    If interObjs.colInterYZLT IsNot Nothing AndAlso interObjs.colInterYZLT.Count > 0 Then
                        delBoard = True
                    End If
                End If
            End If


            '处理上翻 2011,1,25
            Dim addfloor As Integer = 0
            '柱体体积
            If curCalcRuleName.Contains("砼柱模板含柱帽上翻") Then
                ' The upturn count `addfloor` is computed only when both heights are positive;
                ' otherwise it stays 0 and `remark` and `characteristic` are left untouched.
                If zcHeight > 0 AndAlso ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor) & ";"
                    calcResult.characteristic = characteristic & "上翻" & addfloor & ";"
                End If
                ' The formula text lists S in m², and h0 and H in metres, matching the terms of
                ' the result on the next line.
                calcResult.formula = "S" & CTDbl(area / 1000 / 1000) & "*(h0" & CTDbl(calcheight / 1000) & "-H" & CTDbl(thickBoardThick / 1000) & ")"
                ' Example: area 400000 mm², `calcheight` 3000 and `thickBoardThick` 120 give
                ' 400000 × 2880 = 1,152,000,000 mm³, which is 1.152 m³.
                calcResult.result = area * (calcheight - thickBoardThick) / 1000 / 1000 / 1000
                ' In "带与不带" mode the volume is multiplied by the upturn count, so an `addfloor` of
                ' 0 yields a result of 0.
                If CGSplitMethod.mode = "带与不带" Then
                    calcResult.formula = "n*" & calcResult.formula & "×" & addfloor
                    calcResult.result *= addfloor
                End If
                ' Runs after the result is set; `colField` is still the empty collection created
                ' above on this path.
                GetDedectionsCheckContent(curEle, colField, MemoryProperDataClass.CurType, countItem, calcResult)
            ElseIf CGVolMethod.mode = "无柱帽" Then
                ' All intersection data gathered above, plus `elem` and `cursolid`, go to
                ' `CalcQZSplitCGVol`, which produces the result for this mode. This method then
                ' adds no check content of its own.
                CalcQZSplitCGVol(elem, cursolid, zcHeight, delBoard, cHasCalcInterObjs, interObjs, CGVolMethod, CGAddFloorMethod, CGSplitMethod, pHangingboardArea, calcResult, countItem, characteristic)

            Else
                ' When `zcHeight` does not exceed `CGCondition`, no formula or result is written
                ' here, and only the check content at the end is added.
                If zcHeight > CGCondition Then
                    If ZJCCondition > 0 Then
                        calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor) & ";"
                        calcResult.characteristic = characteristic & "上翻" & addfloor & ";"
                    End If
                    Dim tmpSolid As Solid
                    '如果不是连续顶成形
                    Dim DelSolidVol As Double = 0.0
                    ' There are three cases. If `IsUD` is false, area × height minus the
                    ' sub-volumes is used. If `IsUD` is true and `delBoard` or `isGenericModel`
                    ' holds, the cut solid volume minus the sub-volumes is used. Otherwise area
                    ' minus hanging board, times net height, minus wall-type volumes is used.
                    If Not IsUD(m_Doc, curEle, CurGraphy) Then
                        tmpSolid = cursolid
                        If CGVolMethod.mode = "带不带柱帽" Then
                            ' The plane is horizontal at `zcDownHeight` + `CGCondition`
                            ' millimetres, converted to feet. For example, 0 + 600 sits at about
                            ' 1.9685 ft. `CutWithHalfSpace` keeps the part of the solid on the
                            ' side the upward normal points to, which is the part above that
                            ' height.
                            Dim plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            tmpSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, plane)
                        End If

                        ' `GetPoleSubVol` measures the sub-volumes against the possibly cut solid.
                        ' They are divided by 1000³ just like the mm-based area × height term.
                        Dim interVol As PoleVolInfo = GetPoleSubVol(tmpSolid, cHasCalcInterObjs, interObjs, colField, countItem)
                        ' Several labels repeat, such as "减Va2" and "减Va1", so the text cannot be
                        ' read back by label. Any term added or removed must be changed both here
                        ' and in the sum on the result line.
                        calcResult.formula = "S" & CTDbl(area / 1000 / 1000) & "×(h0" & CTDbl(calcheight / 1000) & "-h3" & CTDbl(tmpTpyye / 1000) & ")-减Va1" & CTDbl(interVol.InterYZZVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZLVol / 1000 / 1000 / 1000) &
                        "-减Va3" & CTDbl(interVol.InterYZQVol / 1000 / 1000 / 1000) &
                        "-减Va4" & CTDbl(interVol.InterYZNEQVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZBVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZYTBVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZKTBVol / 1000 / 1000 / 1000) &
                         "-减Va2" & CTDbl(interVol.InterYZLTVol / 1000 / 1000 / 1000) &
                        "-减Va1" & CTDbl(interVol.InterXGVol / 1000 / 1000 / 1000) & "-减Vmtj" & CTDbl(interVol.InterMTJVol / 1000 / 1000 / 1000) &
                        "-减Vdljc" & CTDbl(interVol.InterDLJCVol / 1000 / 1000 / 1000) &
                        "-减Vzd" & CTDbl(interVol.InterZDVol / 1000 / 1000 / 1000) &
                        "-减Vjsj" & CTDbl(interVol.InterJSJVol / 1000 / 1000 / 1000) &
                        "-减Vjcl" & CTDbl(interVol.InterJCLVol / 1000 / 1000 / 1000) & "-减Vtxjc" & CTDbl(interVol.InterTXJCVol / 1000 / 1000 / 1000) & "-减Vsbjc" & CTDbl(interVol.InterSBJCVol / 1000 / 1000 / 1000) & "-减V柱帽体积" & CTDbl(interVol.InterZMVol / 1000 / 1000 / 1000) &
                        "-减V墙体体积" & CTDbl(interVol.InterPoleVol / 1000 / 1000 / 1000) & "-减V砖墙体积" & CTDbl(interVol.InterTWallVol / 1000 / 1000 / 1000) & "-减V梁体积" & CTDbl(interVol.InterGirderVol / 1000 / 1000 / 1000) & "-减V斜梁体积" & CTDbl(interVol.InterRFQGirderVol / 1000 / 1000 / 1000) & "-减V板体积" & CTDbl(interVol.InterBoardVol / 1000 / 1000 / 1000) &
                        "-减VMCD" & CTDbl(interVol.InterMCDVol / 1000 / 1000 / 1000) & "-减V墙裙" & CTDbl(interVol.InterQLVol / 1000 / 1000 / 1000)
                        ' Example: area 400000, `calcheight` 3000 and `tmpTpyye` 600 give 400000 ×
                        ' 2400 = 960,000,000 mm³. That is 0.96 m³ before the summed sub-volumes
                        ' are subtracted.
                        calcResult.result = area * (calcheight - tmpTpyye) / 1000 / 1000 / 1000 - (
                                          interVol.InterYZZVol + interVol.InterYZLVol + interVol.InterYZQVol + interVol.InterYZNEQVol + interVol.InterXGVol +
                                           interVol.InterYZBVol + interVol.InterYZYTBVol + interVol.InterYZKTBVol + interVol.InterYZLTVol + interVol.InterMTJVol + interVol.InterDLJCVol +
                                           interVol.InterZDVol + interVol.InterJSJVol + interVol.InterJCLVol + interVol.InterTXJCVol + interVol.InterSBJCVol +
                                           interVol.InterZMVol + interVol.InterPoleVol + interVol.InterTWallVol + interVol.InterGirderVol + interVol.InterBoardVol + interVol.InterMCDVol + interVol.InterRFQGirderVol + interVol.InterQLVol) / 1000 / 1000 / 1000

                    ElseIf delBoard = True OrElse isGenericModel = True Then '如果是连续的
                        ' The same half-space cut as the first case is applied. Here, though, the
                        ' solid's own volume replaces area × height.
                        tmpSolid = cursolid
                        If CGVolMethod.mode = "带不带柱帽" Then
                            Dim plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            tmpSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, plane)
                        End If
                        ' Revit reports volume in cubic feet, and 304.8³ turns it into mm³. For
                        ' example, 1 ft³ becomes 28,316,846.592 mm³.
                        DelSolidVol = tmpSolid.Volume * 304.8 * 304.8 * 304.8
                        Dim interVol As PoleVolInfo = GetPoleSubVol(tmpSolid, cHasCalcInterObjs, interObjs, colField, countItem)
                        calcResult.formula = "V1" & CTDbl(DelSolidVol / 1000.0 / 1000.0 / 1000.0) & "-减Va1" & CTDbl(interVol.InterYZZVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZLVol / 1000 / 1000 / 1000) &
                        "-减Va3" & CTDbl(interVol.InterYZQVol / 1000 / 1000 / 1000) &
                        "-减Va4" & CTDbl(interVol.InterYZNEQVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZBVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZYTBVol / 1000 / 1000 / 1000) &
                        "-减Va2" & CTDbl(interVol.InterYZKTBVol / 1000 / 1000 / 1000) &
                         "-减Va2" & CTDbl(interVol.InterYZLTVol / 1000 / 1000 / 1000) &
                        "-减Va1" & CTDbl(interVol.InterXGVol / 1000 / 1000 / 1000) & "-减Vmtj" & CTDbl(interVol.InterMTJVol / 1000 / 1000 / 1000) &
                        "-减Vdljc" & CTDbl(interVol.InterDLJCVol / 1000 / 1000 / 1000) &
                        "-减Vzd" & CTDbl(interVol.InterZDVol / 1000 / 1000 / 1000) &
                        "-减Vjsj" & CTDbl(interVol.InterJSJVol / 1000 / 1000 / 1000) &
                        "-减Vjcl" & CTDbl(interVol.InterJCLVol / 1000 / 1000 / 1000) & "-减Vtxjc" & CTDbl(interVol.InterTXJCVol / 1000 / 1000 / 1000) & "-减Vsbjc" & CTDbl(interVol.InterSBJCVol / 1000 / 1000 / 1000) & "-减V柱帽体积" & CTDbl(interVol.InterZMVol / 1000 / 1000 / 1000) &
                        "-减V墙体体积" & CTDbl(interVol.InterPoleVol / 1000 / 1000 / 1000) & "-减V砖墙体积" & CTDbl(interVol.InterTWallVol / 1000 / 1000 / 1000) & "-减V梁体积" & CTDbl(interVol.InterGirderVol / 1000 / 1000 / 1000) & "-减V斜梁体积" & CTDbl(interVol.InterRFQGirderVol / 1000 / 1000 / 1000) & "-减V板体积" & CTDbl(interVol.InterBoardVol / 1000 / 1000 / 1000) &
                        "-减VMCD" & CTDbl(interVol.InterMCDVol / 1000 / 1000 / 1000) & "-减V墙裙" & CTDbl(interVol.InterQLVol / 1000 / 1000 / 1000)
                        calcResult.result = DelSolidVol / 1000 / 1000 / 1000 - (
                                           interVol.InterYZZVol + interVol.InterYZLVol + interVol.InterYZQVol + interVol.InterYZNEQVol + interVol.InterXGVol +
                                           interVol.InterYZBVol + interVol.InterYZYTBVol + interVol.InterYZKTBVol + interVol.InterYZLTVol + interVol.InterMTJVol + interVol.InterDLJCVol +
                                           interVol.InterZDVol + interVol.InterJSJVol + interVol.InterJCLVol + interVol.InterTXJCVol + interVol.InterSBJCVol +
                                           interVol.InterZMVol + interVol.InterPoleVol + interVol.InterTWallVol + interVol.InterGirderVol + interVol.InterBoardVol + interVol.InterMCDVol + interVol.InterRFQGirderVol + interVol.InterQLVol) / 1000 / 1000 / 1000

                    Else   '非顶
                        ' `inters` holds at most the hanging-board area, tagged with this
                        ' element's up and down heights and id. Both volume helpers below receive
                        ' it, and its area is also taken off `area` in the result.
                        Dim inters As List(Of CptLib.OverObjClass) = New List(Of CptLib.OverObjClass)
                        If pHangingboardArea IsNot Nothing Then
                            Dim oTopBottomObj = New CptLib.OverObjClass
                            oTopBottomObj.obj = pHangingboardArea
                            oTopBottomObj.upHeight = upheight
                            oTopBottomObj.downHeight = downHeight
                            oTopBottomObj.id = curEle.Id.IntegerValue
                            inters.Add(oTopBottomObj)
                            hangingboardAreaValue = pHangingboardArea.CalcArea()
                        End If
                        Dim interWallVol As Double = 0
                        Dim interFrameVol As Double = 0
                        Dim intertzzVol As Double = 0
                        Dim interYZBVol As Double = 0
                        Dim interGridColVol As Double = 0
                        ' This call fills the wall, frame, tzz, grid-column and YZB volumes that
                        ' the result subtracts. It receives the same YZZ, YZL, YZQ and YZB
                        ' collections chosen by `arrRule`.
                        GetPoleWallVolume(curEle, CurGraphy, interObjs.colInterYZZ, interObjs.colInterYZL, interObjs.colInterYZQ, Nothing, Nothing, False, 0, inters, interWallVol, interFrameVol, intertzzVol, 0, 0, colField, interGridColVol, interObjs.colInterYZB, interYZBVol)

                        Dim boardVolume As Double = 0
                        ' The returned average board thickness is subtracted from `calcheight`,
                        ' alongside `tmpTpyye`, in the result below.
                        Dim boardAverPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, interObjs.colInterBoard, Nothing, Nothing, inters, False, CGCondition, boardVolume, 0, 0, 0, colField)
                        calcResult.formula = "S" & CTDbl(area / 1000 / 1000) & "-减Va1" & CTDbl(hangingboardAreaValue / 1000 / 1000) & "*(h0" & CTDbl(calcheight / 1000) & "-H" & CTDbl(boardAverPly / 1000) & "-h3" & CTDbl(tmpTpyye / 1000) & ")"
                        ' Example: area 400000, hanging board 100000, calcheight 3000,
                        ' boardAverPly 120, tmpTpyye 600 gives 300000 × 2280 = 684,000,000
                        ' mm³, or 0.684 m³, before the wall, frame, grid, tzz and YZB volumes are
                        ' subtracted.
                        calcResult.result = ((area - hangingboardAreaValue) * (calcheight - boardAverPly - tmpTpyye) - interWallVol - interFrameVol - interGridColVol - intertzzVol - interYZBVol) / 1000 / 1000 / 1000
                    End If
                    ' This applies to all three cases above. It multiplies by the same `addfloor`
                    ' that stays 0 when `ZJCCondition` is not positive.
                    If CGSplitMethod.mode = "带与不带" Then
                        calcResult.formula = "n*" & calcResult.formula & "×" & addfloor
                        calcResult.result *= addfloor
                    End If
                End If

                ' Reached for every mode except "无柱帽" and the first rule, including when
                ' `zcHeight` ≤ `CGCondition`. In that case `colField` holds only what earlier
                ' calls added.
                GetDedectionsCheckContent(curEle, colField, MemoryProperDataClass.CurType, countItem, calcResult)
            End If

        End If
    End Sub

End Class
