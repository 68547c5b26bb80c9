' Computes the volume of a rectangular column above a height limit and writes the formula text,
' numeric result, remark and characteristic into the ByRef CalcResult. It first resolves the limit
' and the column height, then uses the rule list to choose which neighbouring element collections
' are attached to a PoleVolInterElem holder. It then gathers deduction volumes from
' GetGZZWallVolume and GetPoleBoardAverPly, in that order, because the curve list from the first
' call is passed to the second. Depending on the rule name and the modes, it subtracts either
' those summed volumes from the prism x·y·height, or per-category volumes that GetPoleSubVol
' computes from the solid. An add-floor count can scale the result, and it relies throughout on
' shared state in PubModule and class fields such as curEle, CurGraphy and the col* collections.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Mechanical
Imports CptLib
Imports ElevationLib
Imports CommonLib
Imports System.Windows.Forms
Imports Func
Imports ComponentProper
Imports RevitTranCxSolid

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Output goes only through calcResult. xVal and yVal are multiplied as the two sides of the
    ''' section, and lengths are divided by 1000 for the formula text and by 304.8 for the Revit cut
    ''' plane.
    ''' </summary>
    Private Sub CalcGZZRectCGVol(elem As Element, cursolid As Solid, xVal As Double, yVal As Double,
        ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod,
        ByVal CGSplitMethod As CalcMethod, ByVal curXGAreaObj As CadLib.GraphicsBlock, ByVal thickestBoardPly As Double,
        ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Nothing is written to calcResult when the volume mode is empty; every later branch runs
        ' only with a non-empty mode.
        If CGVolMethod.mode <> "" Then
            Dim bl As New PoleVolInterElem
            Dim intersectFloors As New Collection
            Dim hasUserRule As Boolean = False
            Dim ishavesplit As Boolean = False
            Dim CtrlCondition As Double
            Dim hasCGCondition As Boolean
            ' Called before any limit is read, with zcHeight and PubModule's condition tables, so
            ' CGCondition and ZJCCondition below match this floor height.
            GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
            If CGVolMethod.mode = "" Then
                CtrlCondition = 0
                hasCGCondition = False
            Else
                ' This copies the limit after GetJLCGZJCCondition has set it, so the
                ' volume helpers and the height checks read the same value.
                CtrlCondition = PubModule.CGCondition
                hasCGCondition = True
            End If
            Dim GZZHeight As Integer
            ' The default height comes from the class-level upheight and zcDownHeight. When
            ' IsHaveCTDownPiller reports a lower pillar, the absolute up and down heights replace
            ' it.
            GZZHeight = upheight - zcDownHeight
            If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
                Dim dbUpHeight As Integer = 0
                Dim dbDownHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, dbUpHeight, dbDownHeight)
                GZZHeight = dbUpHeight - dbDownHeight
            End If
            ' Each recognised rule string enables one category of neighbouring elements on bl, so
            ' the volume helpers receive only the categories the rule list names.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains("柱梁交点在柱身") Then
                    ' FilterIntersectElement narrows the class collection to elements meeting
                    ' curEle. hasUserRule becomes True only when such an element exists, and it
                    ' later selects the solid-based GetPoleSubVol path.
                    bl.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If bl.colInterZM IsNot Nothing AndAlso bl.colInterZM.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("柱斜杆在柱身") Then
                    bl.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If bl.colInterZD IsNot Nothing AndAlso bl.colInterZD.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("剪力墙、暗柱在柱身中") Then
                    bl.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If bl.colInterMTJ IsNot Nothing AndAlso bl.colInterMTJ.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("吊顶基层在柱身中") OrElse arrRule.Contains("吊顶面层在柱身中") Then
                    bl.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If bl.colInterDLJC IsNot Nothing AndAlso bl.colInterDLJC.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("角度线在柱身") Then
                    bl.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If bl.colInterJCL IsNot Nothing AndAlso bl.colInterJCL.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("夹心层在柱身") Then
                    bl.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If bl.colInterJSJ IsNot Nothing AndAlso bl.colInterJSJ.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("梯段基层在柱身") OrElse arrRule.Contains("梯段面层在柱身") Then
                    bl.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If bl.colInterTXJC IsNot Nothing AndAlso bl.colInterTXJC.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("散水基层在柱身") Then
                    bl.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If bl.colInterSBJC IsNot Nothing AndAlso bl.colInterSBJC.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                ' From here through the upper-beam rule, the class collections are assigned
                ' unfiltered and hasUserRule is left unchanged, so these categories alone never
                ' select the solid-based path.
                If arrRule.Contains("墙与柱相交") Then
                    bl.colInterTWall = colTwall
                End If
                If arrRule.Contains("柱与梁相交") Then
                    bl.colInterGirder = colGirder
                    bl.listInterRFQGirder = colRFQGirder
                End If
                If arrRule.Contains("柱与板相交") Then
                    bl.colInterBoard = colFloor
                End If
                If arrRule.Contains("模楞单元在柱身中") Then
                    bl.colInterMCD = colMCD
                End If
                If arrRule.Contains("梁托座在柱身中") Then
                    bl.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("梁托座在柱身中") Then
                    bl.colInterYZL = colYZL
                End If
                ' Both bracket rules feed the same bl.colInterYZQ through CopyCollection.
                If arrRule.Contains("圆钛木方块托座在柱身中") Then
                    CopyCollection(colYZQ, bl.colInterYZQ)
                End If
                If arrRule.Contains("圆桩钛方木块托座在柱身中") Then
                    CopyCollection(colYZNEQ, bl.colInterYZQ)
                End If
                If arrRule.Contains("上返梁在柱身中") Then
                    bl.colInterYZB = colYZB
                End If
                ' Unlike the unfiltered assignments above, these three plate categories set
                ' hasUserRule when their collection is non-empty.
                If arrRule.Contains("腰筋托板在柱身中") Then
                    bl.colInterYZYTB = colYZYTB
                    If bl.colInterYZYTB IsNot Nothing AndAlso bl.colInterYZYTB.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("矩形托板在柱身中") Then
                    bl.colInterYZKTB = colYZKTB
                    If bl.colInterYZKTB IsNot Nothing AndAlso bl.colInterYZKTB.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("梁角度托板在柱身中") Then
                    bl.colInterYZLT = colYZLT
                    If bl.colInterYZLT IsNot Nothing AndAlso bl.colInterYZLT.Count > 0 Then
                        hasUserRule = True
                    End If
                End If
                If arrRule.Contains("圆柱模板在柱身中") AndAlso arrRule.Contains("方柱模板在柱身中") Then
                    bl.colInterQL = colQl
                End If
            End If
            Dim listCurveArray As List(Of CptLib.OverObjClass) = Nothing
            Dim YZZVol As Double = 0
            Dim YZLVol As Double = 0
            Dim intPlaneArr As Double = 0
            Dim TWallVol As Double = 0
            Dim JSJVol As Double = 0
            Dim InterJCLVol As Double = 0
            ' The zero-initialised deduction variables and listCurveArray are passed in, and
            ' whatever they hold afterwards feeds the formula and result. listCurveArray is then
            ' handed to GetPoleBoardAverPly, so this call must come first.
            GetGZZWallVolume(curEle, CurGraphy, bl.colInterYZZ, bl.colInterYZL, bl.colInterYZQ, bl.colInterTWall, hasCGCondition, PubModule.CGCondition,
                    listCurveArray, YZZVol, YZLVol, intPlaneArr, InterJCLVol, intersectFloors, JSJVol, bl.colInterYZB, TWallVol)
            Dim InterGirderVol As Double = 0
            Dim hasGirderIntelem As Boolean = False
            Dim InterQLVol As Double = 0
            Dim InterMCDVol As Double = 0
            ' The returned thickness is subtracted from the column height in the prism-based
            ' results. InterGirderVol, InterQLVol, InterMCDVol and hasGirderIntelem are passed for
            ' the helper to fill.
            Dim thickestJCLBoardPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, bl.colInterBoard, bl.colInterGirder,
                bl.listInterRFQGirder, listCurveArray, hasCGCondition, PubModule.CGCondition, 0, 0, InterGirderVol, 0, hasGirderIntelem, intersectFloors, bl.colInterQL, InterQLVol, bl.colInterMCD, InterMCDVol)
            ' everynum stays 0 unless GetAddfloor is called, which matters wherever the result is
            ' multiplied by it.
            Dim everynum As Integer = 0
            ' Rule names containing this text take the prism path regardless of hasUserRule. Only
            ' the board thickness comes off the height here, not the height limit.
            If PubModule.curCalcRuleName.Contains("添加未满高附加层") Then
                ' The add-floor count is computed only when the floor is taller than the limit and
                ' ZJCCondition is positive.
                If zcHeight > PubModule.CGCondition AndAlso CGVolMethod.mode <> "" AndAlso PubModule.ZJCCondition > 0 Then
                    calcResult.remark += GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, everynum) & ""
                    calcResult.characteristic = characteristic & "，附加层分仓数：" & everynum & ""
                End If
                calcResult.formula = "(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(GZZHeight / 1000) & "-" & CTDbl(thickestJCLBoardPly / 1000) &
                    ")-" & CTDbl(YZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(YZLVol / 1000 / 1000 / 1000) & "-" & CTDbl(intPlaneArr / 1000 / 1000 / 1000) &
                    "-" & CTDbl(TWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(JSJVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterJCLVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(InterGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterQLVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterMCDVol / 1000 / 1000 / 1000)
                ' The product and deductions are divided by 1000 three times for cubic units. With
                ' x 600, y 400, height 3000, thickness 120 and no deductions: 600*400*2880/1e9 =
                ' 0.6912.
                calcResult.result = (xVal * yVal * (GZZHeight - thickestJCLBoardPly) - YZZVol - YZLVol - JSJVol - intPlaneArr - TWallVol - InterJCLVol - InterGirderVol - InterQLVol - InterMCDVol) / 1000 / 1000 / 1000
                ' With an empty split mode the result is multiplied by everynum. When GetAddfloor
                ' was skipped, everynum is still 0 and the result becomes 0.
                If CGSplitMethod.mode = "" Then
                    calcResult.formula = "分仓后的柱筑高体积(" & calcResult.formula & ")*分仓数(" & everynum
                    calcResult.result *= everynum
                End If
                ' Deduction check content is written for curEle and the collected intersectFloors
                ' only after the result is set.
                GetDedectionsCheckContent(curEle, intersectFloors, MemoryProperDataClass.CurType, countItem, calcResult)
            Else
                If CGVolMethod.mode = "" Then
                    CalcGZZSplitCGVol(elem, cursolid, zcHeight, hasUserRule, ishavesplit, bl, CGVolMethod, CGAddFloorMethod, CGSplitMethod,
                    calcResult, countItem, characteristic)
                Else
                    ' When the floor is not above the limit, formula and result keep whatever
                    ' calcResult already held, and only the check content at the end is added.
                    If zcHeight > PubModule.CGCondition AndAlso CGVolMethod.mode <> "" Then
                        If PubModule.ZJCCondition > 0 Then
                            calcResult.remark += GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, everynum) & ""
                            calcResult.characteristic = characteristic & "，附加层分仓数：" & everynum & ""
                        End If
                        ' Matched user rules or a generic model use the per-category solid
                        ' deductions. Otherwise the volumes summed from the two helpers above are
                        ' used.
                        If hasUserRule OrElse isGenericModel Then
                            Dim newSolid As Solid = cursolid
                            If CGVolMethod.mode = "" Then
                                ' The plane faces +Z at the limit height above the lower level,
                                ' converted to feet by 304.8; for example 0 + 3600 gives about
                                ' 11.81 ft. CutWithHalfSpace keeps the part of the solid on the
                                ' positive side, above the plane.
                                Dim cutplan As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                                newSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, cutplan)
                            End If
                            ' GetPoleSubVol returns one volume per category. The formula lists the
                            ' same 23 terms that the result sums, in a different order.
                            Dim polesubvol As PoleVolInfo = GetPoleSubVol(newSolid, ishavesplit, bl, intersectFloors, countItem)
                            calcResult.formula = "(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(GZZHeight / 1000) & "-" &
                                CTDbl(CtrlCondition / 1000) & ")-" & CTDbl(polesubvol.InterYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterYZLVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterYZQVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterYZNEQVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterYZYTBVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterYZKTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterYZLTVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterXGVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterZDVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterZMVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterMTJVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterJSJVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterDLJCVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterTXJCVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterSBJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterTWallVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterRFQGirderVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterBoardVol / 1000 / 1000 / 1000) & "-" & CTDbl(polesubvol.InterMCDVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(polesubvol.InterQLVol / 1000 / 1000 / 1000)
                            ' Only the height above the limit is charged: x 600, y 400, height
                            ' 5000 and limit 3600 give 0.6*0.4*1.4 = 0.336 before the category
                            ' volumes are subtracted.
                            calcResult.result = xVal / 1000 * (yVal / 1000) * ((GZZHeight - CtrlCondition) / 1000) - (polesubvol.InterYZZVol + polesubvol.InterYZLVol + polesubvol.InterYZQVol + polesubvol.InterYZNEQVol + polesubvol.InterYZBVol + polesubvol.InterYZYTBVol + polesubvol.InterYZKTBVol + polesubvol.InterYZLTVol + polesubvol.InterXGVol + polesubvol.InterZDVol + polesubvol.InterZMVol + polesubvol.InterTWallVol + polesubvol.InterGirderVol + polesubvol.InterRFQGirderVol + polesubvol.InterBoardVol + polesubvol.InterMCDVol + polesubvol.InterJSJVol + polesubvol.InterQLVol + polesubvol.InterMTJVol + polesubvol.InterDLJCVol + polesubvol.InterJCLVol + polesubvol.InterTXJCVol + polesubvol.InterSBJCVol) / 1000 / 1000 / 1000
                        Else
                            If hasGirderIntelem Then
                                calcResult.formula = "(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(GZZHeight / 1000) & "-" &
                                CTDbl(thickestJCLBoardPly / 1000) & "-" & CTDbl(CtrlCondition / 1000) & ")-" & CTDbl(YZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(YZLVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(intPlaneArr / 1000 / 1000 / 1000) & "-" & CTDbl(TWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(JSJVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterQLVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(InterMCDVol / 1000 / 1000 / 1000)
                            Else
                                calcResult.formula = "(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(GZZHeight / 1000) & "-" &
                                CTDbl(thickestJCLBoardPly / 1000) & "-" & CTDbl(CtrlCondition / 1000) & ")-" & CTDbl(YZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(YZLVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(intPlaneArr / 1000 / 1000 / 1000) & "-" & CTDbl(TWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(JSJVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterQLVol / 1000 / 1000 / 1000) &
                                "-" & CTDbl(InterMCDVol / 1000 / 1000 / 1000)
                            End If
                            ' Both the board thickness and the limit come off the height:
                            ' 600*400*(5000-120-3600)/1e9 = 0.3072 before the summed deductions.
                            calcResult.result = (xVal * yVal * (GZZHeight - thickestJCLBoardPly - CtrlCondition) - YZZVol - YZLVol - JSJVol - intPlaneArr - InterJCLVol - TWallVol - InterGirderVol - InterQLVol - InterMCDVol) / 1000 / 1000 / 1000
                        End If
                        ' Same everynum scaling as on the add-floor rule path, and the result is
                        ' likewise 0 when no add-floor count was computed.
                        If CGSplitMethod.mode = "" Then
                            calcResult.formula = "分仓后的柱筑高体积(" & calcResult.formula & ")*分仓数(" & everynum
                            calcResult.result *= everynum
                        End If
                    End If
                    GetDedectionsCheckContent(curEle, intersectFloors, MemoryProperDataClass.CurType, countItem, calcResult)
                End If
            End If
        End If
    End Sub

End Class
