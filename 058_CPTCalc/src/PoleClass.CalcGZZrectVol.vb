' Computes an element's net volume in cubic metres by starting from its box volume (xVal by yVal
' by height, all divided by 1000) and subtracting the volumes of neighbouring elements that cut
' into it. Each rule name found in arrRule attaches one class-level collection to a
' PoleVolInterElem, either filtered to intersecting elements or assigned whole. Certain rules that
' yield at least one element, or the isGenericModel flag, route the deductions through
' GetPoleSubVol. Otherwise GetGZZWallVolume and then GetPoleBoardAverPly supply them. Both paths
' share retCollItem, which ends in GetDedectionsCheckContent together with the finished formula
' and result.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CadLib
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib
Imports CommLib
Imports BaseControlLib
Imports CommonLib
Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 计算构造柱的yz构件体积
    ''' </summary>
    Private Sub CalcGZZrectVol(ByVal elem As Autodesk.Revit.DB.Element, ByVal cursolid As Autodesk.Revit.DB.Solid,
                              ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double,
                              ByVal arrRule As ArrayList, ByVal curXGAreaObj As GraphicsBlock, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim curinterele As New PoleVolInterElem()
        Dim retCollItem As Collection = New Collection
        ' Becomes True only when one of the rules that set it finds at least one element, and that
        ' decides which deduction path runs.
        Dim bFitCalc As Boolean = False
        ' Never changed in this method, so GetPoleSubVol always receives False here.
        Dim PoleIsEw As Boolean = False

        ' With a null or empty rule list nothing is attached and bFitCalc stays False, so the
        ' second path runs unless isGenericModel is set.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("柱帽") Then
                ' The True argument is passed through to FilterIntersectElement for every filtered
                ' rule in this block, so only the returned subset is stored and counted.
                curinterele.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not curinterele.colInterZM Is Nothing AndAlso curinterele.colInterZM.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            If arrRule.Contains("柱墩") Then
                curinterele.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not curinterele.colInterZD Is Nothing AndAlso curinterele.colInterZD.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            '门头线
            If arrRule.Contains("门头线") Then
                curinterele.colInterMTJ = FilterIntersectElement(elem, colMtj, True)
                If Not curinterele.colInterMTJ Is Nothing AndAlso curinterele.colInterMTJ.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            If arrRule.Contains("底梁截面") OrElse arrRule.Contains("底梁加腋") Then
                curinterele.colInterDLJC = FilterIntersectElement(elem, colDLJC, True)
                If Not curinterele.colInterDLJC Is Nothing AndAlso curinterele.colInterDLJC.Count > 0 Then
                    bFitCalc = True
                End If
            End If

            If arrRule.Contains("兼承重梁") Then
                curinterele.colInterJCL = FilterIntersectElement(elem, colJCL, True)
                If Not curinterele.colInterJCL Is Nothing AndAlso curinterele.colInterJCL.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            If arrRule.Contains("卷闸门涵") Then
                curinterele.colInterJSJ = FilterIntersectElement(elem, colJsj, True)
                If Not curinterele.colInterJSJ Is Nothing AndAlso curinterele.colInterJSJ.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            If arrRule.Contains("天窗下口") OrElse arrRule.Contains("天窗上口") Then
                curinterele.colInterTXJC = FilterIntersectElement(elem, colTxjc, True)
                If Not curinterele.colInterTXJC Is Nothing AndAlso curinterele.colInterTXJC.Count > 0 Then
                    bFitCalc = True
                End If
            End If

            If arrRule.Contains("散水坡") Then
                curinterele.colInterSBJC = FilterIntersectElement(elem, colSbjc, True)
                If Not curinterele.colInterSBJC Is Nothing AndAlso curinterele.colInterSBJC.Count > 0 Then
                    bFitCalc = True
                End If
            End If

            ' From here to the "圆柱壁" rule, collections are assigned without intersection filtering
            ' and do not set bFitCalc, so these rules alone never switch to GetPoleSubVol.
            If arrRule.Contains("墙身下口") OrElse arrRule.Contains("墙身上口") Then
                curinterele.colInterQL = colQl
            End If

            If arrRule.Contains("T形墙") Then
                curinterele.colInterTWall = colTwall '与T形墙相交
            End If
            If arrRule.Contains("梁腋间高") Then
                curinterele.colInterGirder = colGirder
                ' Both girder collections are set together because GetPoleBoardAverPly reads them
                ' as a pair on the second path.
                curinterele.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("板间高") Then
                curinterele.colInterBoard = colFloor
            End If
            If arrRule.Contains("M型槽") Then
                curinterele.colInterMCD = colMCD
            End If
            If arrRule.Contains("圆柱帽") Then
                curinterele.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("圆柱脚") Then
                curinterele.colInterYZL = colYZL
            End If
            ' This rule and "圆柱墩" both copy into colInterYZQ, so with both rules present that
            ' collection receives the contents of colYZQ and of colYZNEQ.
            If arrRule.Contains("圆柱墩-圆球") Then
                CopyCollection(colYZQ, curinterele.colInterYZQ)
            End If
            If arrRule.Contains("圆柱墩") Then
                CopyCollection(colYZNEQ, curinterele.colInterYZQ)
            End If
            If arrRule.Contains("圆柱壁") Then
                curinterele.colInterYZB = colYZB
            End If
            ' The three "圆柱壁…" sub-rules below are assigned whole but, unlike "圆柱壁", still set
            ' bFitCalc when their collection is non-empty.
            If arrRule.Contains("圆柱壁台唇") Then
                curinterele.colInterYZYTB = colYZYTB
                If Not curinterele.colInterYZYTB Is Nothing AndAlso curinterele.colInterYZYTB.Count > 0 Then
                    bFitCalc = True
                End If

            End If

            If arrRule.Contains("圆柱壁空腔") Then
                curinterele.colInterYZKTB = colYZKTB
                If Not curinterele.colInterYZKTB Is Nothing AndAlso curinterele.colInterYZKTB.Count > 0 Then
                    bFitCalc = True
                End If
            End If
            If arrRule.Contains("圆柱壁连线") Then
                curinterele.colInterYZLT = colYZLT
                If Not curinterele.colInterYZLT Is Nothing AndAlso curinterele.colInterYZLT.Count > 0 Then
                    bFitCalc = True
                End If
            End If



        End If
        If bFitCalc OrElse isGenericModel Then
            ' Returns one volume per neighbour kind in cubic millimetres and adds deduction
            ' entries to retCollItem for the check at the end.
            Dim ret = GetPoleSubVol(cursolid, PoleIsEw, curinterele, retCollItem, countItem)

            ' The text lists the same 23 deductions that the next statement subtracts, each shown
            ' in cubic metres by dividing by 1000 three times.
            calcResult.formula = "计算公式:" & CTDbl(xVal / 1000) & "m*" &
                CTDbl(yVal / 1000) & "m*" & CTDbl(height / 1000) & "m-(" &
                CTDbl(ret.InterYZZVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZLVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZQVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZNEQVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZBVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZYTBVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZKTBVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterYZLTVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterXGVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterZDVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterZMVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterMTJVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterDLJCVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterJSJVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterJCLVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterTXJCVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterSBJCVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterTWallVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterGirderVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterRFQGirderVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterBoardVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterMCDVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(ret.InterQLVol / 1000 / 1000 / 1000)
            ' For example, xVal = 240, yVal = 370 and height = 3000 give 0.24 × 0.37 × 3 = 0.2664
            ' m3. Deductions summing to 18,000,000 mm3 divide down to 0.018, leaving 0.2484 m3.
            calcResult.result = ((xVal / 1000) * (yVal / 1000) * (height / 1000) -
                        (ret.InterYZZVol + ret.InterYZLVol + ret.InterYZQVol + ret.InterYZNEQVol + ret.InterYZBVol + ret.InterYZYTBVol + ret.InterYZKTBVol + ret.InterYZLTVol + ret.InterXGVol + ret.InterZDVol + ret.InterZMVol + ret.InterTWallVol + ret.InterGirderVol + ret.InterRFQGirderVol + ret.InterBoardVol + ret.InterMCDVol + ret.InterQLVol + ret.InterJSJVol + ret.InterMTJVol + ret.InterDLJCVol + ret.InterJCLVol + ret.InterTXJCVol + ret.InterSBJCVol) / 1000 / 1000 / 1000)
        Else
            ' Starts as Nothing and goes by reference into GetGZZWallVolume and then
            ' GetPoleBoardAverPly, so the two calls must stay in this order.
            Dim listOverObjClass As List(Of OverObjClass) = Nothing
            Dim interTwallVol As Double = 0

            Dim interGirderVol As Double = 0
            Dim interZDVol As Double = 0
            Dim interQLVol As Double = 0
            Dim interYZB As Double = 0
            Dim interMcdvol As Double = 0
            ' Fills the ByRef volume totals declared above from the T-wall, circular and "圆柱壁"
            ' collections, and appends its deductions to retCollItem.
            Call GetGZZWallVolume(curEle, CurGraphy, curinterele.colInterYZZ,
                                   curinterele.colInterYZL, curinterele.colInterYZQ, curinterele.colInterTWall, False,
                                   PubModule.CGCondition, listOverObjClass, interTwallVol, interGirderVol, interZDVol,
                                   interQLVol, retCollItem, interMcdvol, curinterele.colInterYZB, interYZB)
            Dim interRFQGirderVol As Double = 0, interBoardVol As Double = 0, interGirderBoardAverPly As Double = 0
            Dim interGirderLtjVol As Double = 0, bHasLtj As Boolean = False, interQLVol2 As Double = 0, integerBoardVol As Double = 0
            ' Returns a thickness that is subtracted from height rather than a volume. Other
            ' amounts, such as interRFQGirderVol, interQLVol2 and integerBoardVol, come back
            ' through ByRef arguments, and bHasLtj picks the formula text below.
            Dim boardAverPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, curinterele.colInterBoard, curinterele.colInterGirder, curinterele.listInterRFQGirder, listOverObjClass, False, PubModule.CGCondition, interGirderBoardAverPly, interGirderLtjVol, interRFQGirderVol, interBoardVol, bHasLtj, retCollItem, curinterele.colInterQL, interQLVol2, curinterele.colInterMCD, integerBoardVol)
            If bHasLtj Then
                calcResult.formula = "计算公式:" & CTDbl(xVal / 1000) & "m*" & CTDbl(yVal / 1000) & "*" & CTDbl(height / 1000) & "-圈梁板间高:" & CTDbl(boardAverPly / 1000) & "-穿墙梁体积-" &
                CTDbl(interTwallVol / 1000 / 1000 / 1000) & "-圈梁体积" & CTDbl(interGirderVol / 1000 / 1000 / 1000) & "-过人洞墙体体积" &
                CTDbl(interZDVol / 1000 / 1000 / 1000) & "-窗套体积" & CTDbl(interYZB / 1000 / 1000 / 1000) &
                "-M型槽:" & CTDbl(interMcdvol / 1000 / 1000 / 1000) & "-阳台体积" & CTDbl(interQLVol / 1000 / 1000 / 1000) & "m3+" &
                CTDbl(interRFQGirderVol / 1000 / 1000 / 1000) & "-阳台墙段体积:" & CTDbl(interQLVol2 / 1000 / 1000 / 1000) & "m-圈梁板间高体积:" & CTDbl(integerBoardVol / 1000 / 1000 / 1000)
            Else
                calcResult.formula = "计算公式:" & CTDbl(xVal / 1000) & "m*" & CTDbl(yVal / 1000) & "*" & CTDbl(height / 1000) & "-圈梁板间高:" & CTDbl(boardAverPly / 1000) & "-穿墙梁体积-" &
                CTDbl(interTwallVol / 1000 / 1000 / 1000) & "-圈梁体积" & CTDbl(interGirderVol / 1000 / 1000 / 1000) & "-过人洞墙体体积" &
                CTDbl(interZDVol / 1000 / 1000 / 1000) & "-窗套体积" & CTDbl(interYZB / 1000 / 1000 / 1000) &
               "-M型槽:" & CTDbl(interMcdvol / 1000 / 1000 / 1000) & "-阳台体积" & CTDbl(interQLVol / 1000 / 1000 / 1000) & "m3+" &
               CTDbl(interRFQGirderVol / 1000 / 1000 / 1000) & "-阳台墙段体积:" & CTDbl(interQLVol2 / 1000 / 1000 / 1000) & "m-圈梁板间高体积:" & CTDbl(integerBoardVol / 1000 / 1000 / 1000)
            End If

            ' The height is reduced first and the product is divided only once. For example, 240 ×
            ' 370 × (3000 − 120) = 255,744,000 mm3, and after removing 10,000,000 mm3 of
            ' deductions the result is 245,744,000 / 10^9 ≈ 0.2457 m3.
            calcResult.result = ((xVal) * (yVal) * (height - boardAverPly) - interTwallVol - interGirderVol - interMcdvol - interZDVol - interQLVol - interYZB - interRFQGirderVol - interQLVol2 - integerBoardVol) / 1000 / 1000 / 1000
        End If

        ' Runs after either path so the collected deduction items, the count label and the
        ' finished calcResult are checked together.
        GetDedectionsCheckContent(curEle, retCollItem, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
