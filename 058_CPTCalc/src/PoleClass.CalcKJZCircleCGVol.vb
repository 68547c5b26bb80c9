' Computes the volume, in cubic metres, of a circular column for quantity takeoff, and writes a
' readable formula, the numeric result, remarks and feature text into calcResult. The height comes
' from class fields, or from absolute top and bottom elevations when available. The method then
' resolves the height thresholds and gathers the elements named by the deduction rules into a
' PoleVolInterElem. Based on the rule name, the volume mode and whether anything intersects, it
' takes one of four paths: deduct only the board thickness, delegate to CalcKJZSplitCGVol,
' subtract the volumes of solid intersections, or approximate from areas and average thicknesses.
' Lengths are handled as millimetres, so every volume is divided by 1000 three times, and π is
' always taken as 3.14.
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports CadLib
Imports CPTCalc.PubModule
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    '层高

#Region "开孔相关"
#End Region
#Region "预留相关（先不考虑直径大于100的情况）"
#End Region

#Region "装修相关"

#End Region
#Region "机电相关"
#End Region

    '''<summary>执行圆柱的空间换算工程量（只支持自动立方米的计算，缺少计算单位）</summary>
    Private Sub CalcKJZCircleCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal curXGAreaObj As GraphicsBlock, ByVal thickestBoardPly As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' The default height spans from the column's bottom elevation field to the upper height
        ' field; both are class state set outside this method.
        Dim curheight = upheight - zcDownHeight

		'2016年4月23日-加柱顶标高的处理
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            ' When IsHaveCTDownPiller reports true, the height becomes the difference of the
            ' absolute top and bottom values read into these two integers, so that height carries
            ' no fractional part.
            Dim uptop As Integer = 0
            Dim uptoz As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, uptop, uptoz)
            curheight = uptop - uptoz
        End If

        ' Full-height mode writes nothing here. calcResult keeps what it held, and no check
        ' content is added for this column.
        If CGVolMethod.mode = g_cStrFullHeight Then '全高模式
            Exit Sub
        End If
        '基本的条件
        GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        ' Collects, per deduction kind, the elements that GetPoleSubVol or the approximate helpers
        ' later subtract from the column.
        Dim curPoleVol As New PoleVolInterElem
        Dim curInterXGObj As GraphicsBlock = Nothing
        Dim curPoleArea As Double = 0
        Dim hasInterObj As Boolean = False
        Dim haps As Boolean = False '保证不是暗柱不上墙
        Dim curFloorThckness As Double = 0
        Dim curColDifObj As New Collection
        Dim JCLCGCondition As Double
        Dim CGhas As Boolean
        ' In from-structure mode no height threshold is subtracted and CGhas is passed as False to
        ' the helpers. Otherwise JCLCGCondition equals CGCondition; with a height of 4500 and a
        ' threshold of 3600, only the 900 above it counts before the other deductions.
        If CGVolMethod.mode = g_cStrFromStruct Then
            JCLCGCondition = 0
            CGhas = False
        Else
            JCLCGCondition = CGCondition
            CGhas = True
        End If
        ' Each rule present fills one kind of collection. Kinds filtered by intersection set
        ' hasInterObj only when at least one element of that kind intersects the column. The
        ' board, AZ, YZZ, YZL, YZQD, YZNEQ and YZB kinds are assigned without setting hasInterObj,
        ' so on their own they never select the solid-based path.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then '存在扣减项的时候
            '1。先取相交的项
            If arrRule.Contains(g_strXG) Then
                ' The XG rule also hands the area block to the approximate path. isNotStanderXG
                ' selects the solid-based path even when no XG element intersects.
                haps = True
                curInterXGObj = curXGAreaObj
                curPoleVol.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If isNotStanderXG OrElse (curPoleVol.colInterXG IsNot Nothing AndAlso curPoleVol.colInterXG.Count > 0) Then
                    hasInterObj = True
                End If
            End If
            If arrRule.Contains(g_strZM) Then
                curPoleVol.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If curPoleVol.colInterZM IsNot Nothing AndAlso curPoleVol.colInterZM.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            If arrRule.Contains(g_strZD) Then
                curPoleVol.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If curPoleVol.colInterZD IsNot Nothing AndAlso curPoleVol.colInterZD.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '二维板
            If arrRule.Contains(g_strBZ) Then
                ' Boards are taken whole rather than filtered by intersection. The thickest ply
                ' becomes the single thickness deducted in the rule-name path.
                curPoleVol.colInterBoard = colFloor
                curFloorThckness = thickestBoardPly
            End If
            '------------2014年12月27日--添加梁相关的规则----start------
            '梁相关的梁垫块
            If arrRule.Contains(g_strMTJ) Then
                curPoleVol.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If curPoleVol.colInterMTJ IsNot Nothing AndAlso curPoleVol.colInterMTJ.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '地脚线--门套線合并，10月16号再次修改
            If arrRule.Contains(g_strDLJC) OrElse arrRule.Contains(g_strMTX) Then
                curPoleVol.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If curPoleVol.colInterDLJC IsNot Nothing AndAlso curPoleVol.colInterDLJC.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '集水井
            If arrRule.Contains(g_strJSJ) Then
                curPoleVol.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If curPoleVol.colInterJSJ IsNot Nothing AndAlso curPoleVol.colInterJSJ.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '夹層楼
            If arrRule.Contains(g_strJCL) Then
                curPoleVol.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If curPoleVol.colInterJCL IsNot Nothing AndAlso curPoleVol.colInterJCL.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '踏脚板
            If arrRule.Contains(g_strTXJC) OrElse arrRule.Contains(g_strLTTXJC) Then
                curPoleVol.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If curPoleVol.colInterTXJC IsNot Nothing AndAlso curPoleVol.colInterTXJC.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            ' 设备基础
            If arrRule.Contains(g_strSBJC) Then
                curPoleVol.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If curPoleVol.colInterSBJC IsNot Nothing AndAlso curPoleVol.colInterSBJC.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            If arrRule.Contains(g_strAZ) Then
                curPoleVol.colInterPole = colKQPole1
            End If
            '2017年1月16日，增加留洞，圆柱，三角柱，小于100的圆洞的扣减
            If arrRule.Contains(g_strYZZ) Then
                curPoleVol.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(g_strYZL) Then
                curPoleVol.colInterYZL = colYZL
            End If
            ' The YZQD and YZNEQ rules both pass colInterYZQ as the CopyCollection target, so they
            ' feed one shared collection.
            If arrRule.Contains(g_strYZQD) Then
                CopyCollection(colYZQ, curPoleVol.colInterYZQ)
            End If
            If arrRule.Contains(g_strYZNEQ) Then
                CopyCollection(colYZNEQ, curPoleVol.colInterYZQ)
            End If
            If arrRule.Contains(g_strYZB) Then
                curPoleVol.colInterYZB = colYZB
            End If
            ' The YZYTB, YZKTB and YZLT kinds are assigned unfiltered, yet any non-empty
            ' collection of these kinds still selects the solid-based path.
            If arrRule.Contains(g_strYZYTB) Then
                curPoleVol.colInterYZYTB = colYZYTB
                If curPoleVol.colInterYZYTB IsNot Nothing AndAlso curPoleVol.colInterYZYTB.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            If arrRule.Contains(g_strYZKTB) Then
                curPoleVol.colInterYZKTB = colYZKTB
                If curPoleVol.colInterYZKTB IsNot Nothing AndAlso curPoleVol.colInterYZKTB.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            If arrRule.Contains(g_strYZLT) Then
                curPoleVol.colInterYZLT = colYZLT
                If curPoleVol.colInterYZLT IsNot Nothing AndAlso curPoleVol.colInterYZLT.Count > 0 Then
                    hasInterObj = True
                End If
            End If
            '------------2014年12月27日---end----
        End If
        ' coefficient stays 0 unless a GetAddfloor call is reached. When the split mode is on, a
        ' coefficient of 0 makes the final result 0.
        Dim coefficient As Integer = 0
        ' This branch exits after writing its own formula, result and check content.
        If curCalcRuleName.Contains(g_StrKJZ) Then '扣减砖公式
            ' Floor counting needs both a positive column height and a positive ZJC threshold;
            ' otherwise no remark or feature text is added.
            If zcHeight > 0 AndAlso ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, coefficient) & vbCrLf
                calcResult.characteristic = characteristic & g_str_tzms & coefficient & g_str_block '特征描述()块
            End If
            calcResult.formula = g_strs176 & CTDbl(radius / 1000) & g_strConj2 & CTDbl(radius / 1000) & g_cStrs31 & "3.14*(" & CTDbl(curheight / 1000) & g_strConj16 & CTDbl(curFloorThckness / 1000) & g_strs32
            ' For example, radius 300, height 3000 and thickest ply 120 give 300*300*3.14*2880 =
            ' 813,888,000, which divided by 1000³ is 0.813888 m³. No intersection volumes are
            ' subtracted in this path.
            calcResult.result = radius * radius * 3.14 * (curheight - curFloorThckness) / 1000 / 1000 / 1000
            ' Split mode wraps the formula in brackets and multiplies both the text and the value
            ' by the floor coefficient.
            If CGSplitMethod.mode = g_cStrTrue Then
                calcResult.formula = cStrLeft & calcResult.formula & cStrRight & cStrMultiply & coefficient
                calcResult.result = calcResult.result * coefficient
            End If
            GetDedectionsCheckContent(curEle, curColDifObj, MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        ElseIf CGVolMethod.mode = g_cStrFromGraph Then
            '圆柱目前没有图示
            CalcKJZSplitCGVol(elem, cursolid, zcHeight, hasInterObj, haps, curPoleVol, CGVolMethod, CGAddFloorMethod, CGSplitMethod, curInterXGObj, calcResult, countItem, characteristic)
            ' CalcKJZSplitCGVol writes the result and check content for graph mode itself, so this
            ' method returns without calling GetDedectionsCheckContent.
            Exit Sub
        End If
        ' A height at or below the threshold writes no formula or result here; only the check
        ' content is appended below.
        If zcHeight > CGCondition Then
            If ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, coefficient) & vbCrLf
                calcResult.characteristic = characteristic & g_str_tzms & coefficient & g_str_block '特征描述()块
            End If
            ' The solid path runs when something was found to intersect or the element is a
            ' generic model. Otherwise areas and average thicknesses stand in for the real
            ' overlaps.
            If hasInterObj OrElse isGenericModel Then '精确计算
                Dim outSolid As Solid = cursolid
                ' With this mode on, the solid is cut by a horizontal plane at bottom elevation
                ' plus threshold. The millimetre value is divided by 304.8 because Revit's
                ' internal lengths are feet, and CutWithHalfSpace keeps the side the +Z normal
                ' points to, the part above.
                If CGVolMethod.mode = g_cStrTrue Then
                    Dim curpl As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    outSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curpl)
                End If
                ' Returns one intersected volume per deduction kind in cubic millimetres; each is
                ' converted separately for the formula text.
                Dim curPoleInfo As PoleVolInfo = GetPoleSubVol(outSolid, haps, curPoleVol, curColDifObj, countItem)
                calcResult.formula = g_strs176 & CTDbl(radius / 1000) & g_strConj2 & CTDbl(radius / 1000) & g_cStrs31 & "3.14*(" & CTDbl(curheight / 1000) & g_strConj4 & CTDbl(JCLCGCondition / 1000) & g_strConj157 _
                                                                             & CTDbl(curPoleInfo.InterYZZVol / 1000 / 1000 / 1000) & g_strConj158 & CTDbl(curPoleInfo.InterYZLVol / 1000 / 1000 / 1000) & g_strConj186 & CTDbl(curPoleInfo.InterYZQVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj187 & CTDbl(curPoleInfo.InterYZNEQVol / 1000 / 1000 / 1000) & g_strConj188 & CTDbl(curPoleInfo.InterYZBVol / 1000 / 1000 / 1000) & g_strConj191 & CTDbl(curPoleInfo.InterYZYTBVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj192 & CTDbl(curPoleInfo.InterYZKTBVol / 1000 / 1000 / 1000) & g_strConj193 & CTDbl(curPoleInfo.InterYZLTVol / 1000 / 1000 / 1000) & g_strs102 & CTDbl(curPoleInfo.InterXGVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj92 & CTDbl(curPoleInfo.InterMTJVol / 1000 / 1000 / 1000) & g_strConj179 & CTDbl(curPoleInfo.InterDLJCVol / 1000 / 1000 / 1000) & g_strConj7 & CTDbl(curPoleInfo.InterZDVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj90 & CTDbl(curPoleInfo.InterJSJVol / 1000 / 1000 / 1000) & g_strConj91 & CTDbl(curPoleInfo.InterJCLVol / 1000 / 1000 / 1000) & g_strConj149 & CTDbl(curPoleInfo.InterTXJCVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj195 & CTDbl(curPoleInfo.InterSBJCVol / 1000 / 1000 / 1000) & g_strConj99 & CTDbl(curPoleInfo.InterZMVol / 1000 / 1000 / 1000) & g_strConj33 & CTDbl(curPoleInfo.InterPoleVol / 1000 / 1000 / 1000) _
                                                                          & g_strConj100 & CTDbl(curPoleInfo.InterTWallVol / 1000 / 1000 / 1000) & g_strConj74 & CTDbl(curPoleInfo.InterGirderVol / 1000 / 1000 / 1000) & g_strConj132 & CTDbl(curPoleInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & g_strConj251 & CTDbl(curPoleInfo.InterBoardVol / 1000 / 1000 / 1000) & g_strConj252 & CTDbl(curPoleInfo.InterMCDVol / 1000 / 1000 / 1000) & g_strConj117 & CTDbl(curPoleInfo.InterQLVol / 1000 / 1000 / 1000)
                ' The gross cylinder above the threshold minus the sum of all intersected volumes.
                ' For example, radius 250, height 4500 and threshold 3600 give 196250*900 =
                ' 176,625,000, or 0.176625 m³ before subtracting the listed volumes.
                calcResult.result = ((radius * radius * 3.14) * (curheight - JCLCGCondition) / 1000 / 1000 / 1000) - (curPoleInfo.InterYZZVol + curPoleInfo.InterYZLVol + curPoleInfo.InterYZQVol + curPoleInfo.InterYZNEQVol + curPoleInfo.InterYZBVol _
                                                                                                             + curPoleInfo.InterYZYTBVol + curPoleInfo.InterYZKTBVol + curPoleInfo.InterYZLTVol + curPoleInfo.InterMTJVol + curPoleInfo.InterDLJCVol _
                                                                                                             + curPoleInfo.InterZDVol + curPoleInfo.InterJSJVol + curPoleInfo.InterJCLVol + curPoleInfo.InterTXJCVol + curPoleInfo.InterSBJCVol _
                                                                                                             + curPoleInfo.InterZMVol + curPoleInfo.InterPoleVol + curPoleInfo.InterXGVol _
                                                                                                             + curPoleInfo.InterTWallVol + curPoleInfo.InterGirderVol + curPoleInfo.InterBoardVol + curPoleInfo.InterMCDVol + curPoleInfo.InterRFQGirderVol + curPoleInfo.InterQLVol) / 1000 / 1000 / 1000
            Else
                ' The XG area block is wrapped with this column's upper and lower heights and its
                ' id, so the helpers below can account for it. Its area is removed from the
                ' circular cross-section.
                Dim colOverObjs As New List(Of OverObjClass) '只有二维板需要进行面积计算
                If curInterXGObj IsNot Nothing Then
                    Dim curOverAreaObj As New OverObjClass With {.obj = curInterXGObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                    colOverObjs.Add(curOverAreaObj)
                    curPoleArea = curInterXGObj.CalcArea
                End If
                '中间层的处理
                Dim curdljcX As Double = 0, curJsjX As Double = 0, curJclX As Double = 0
                Dim curMultiFaceVol As Double = 0 '立面异型俗称侧遮
                Dim curMTJVol As Double = 0
                Dim curTxjcXPJ As Double = 0
                ' Fills the middle-layer deduction volumes (DLJC, JSJ, JCL, TXJC, MTJ and the
                ' side-shading volume) through the variables passed in. It also adds to
                ' curColDifObj, which the check content uses at the end.
                GetPoleWallVolume(curEle, CurGraphy, curPoleVol.colInterYZZ, curPoleVol.colInterYZL, curPoleVol.colInterYZQ, curPoleVol.colInterPole, curPoleVol.colInterTWall, CGhas,
                                  CGCondition, colOverObjs, curdljcX, curJsjX, curJclX, curTxjcXPJ, 0, curColDifObj, curMTJVol, curPoleVol.colInterYZB, curMultiFaceVol)

                Dim curplateVol As Double = 0
                ' Returns the average board thickness over the column, which is taken off the
                ' height in addition to the threshold.
                Dim curAverPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, curPoleVol.colInterBoard, Nothing, Nothing, colOverObjs,
                                                               CGhas, CGCondition, curplateVol, 0, 0, 0, curColDifObj)

                calcResult.formula = "(" & "π*" & CTDbl(radius / 1000) & g_strConj2 & CTDbl(radius / 1000) & g_strConj289 & CTDbl(curPoleArea / 1000 / 1000) & g_strConj27 & CTDbl(curheight / 1000) & g_strConj16 & CTDbl(curAverPly / 1000) & g_strConj4 & CTDbl(JCLCGCondition / 1000) _
                                    & g_strs229 & CTDbl(curdljcX / 1000 / 1000 / 1000) & g_strs230 & CTDbl(curJsjX / 1000 / 1000 / 1000) & g_strs231 & CTDbl(curJclX / 1000 / 1000 / 1000) _
                                      & g_strs232 & CTDbl(curMultiFaceVol / 1000 / 1000 / 1000) & g_strs233 & CTDbl(curMTJVol / 1000 / 1000 / 1000) _
                                                                          & g_strs234 & CTDbl(curTxjcXPJ / 1000 / 1000 / 1000)
                ' For example, radius 250, no XG area, height 4500, average ply 100, threshold
                ' 3600 and no other volumes give 196250*800 = 157,000,000, or 0.157 m³.
                calcResult.result = ((radius * radius * 3.14 - curPoleArea) * (curheight - curAverPly - JCLCGCondition) - curdljcX - curJsjX - curJclX - curMultiFaceVol - curMTJVol - curTxjcXPJ) / 1000 / 1000 / 1000
            End If
            ' Split mode multiplies by the same coefficient as the rule-name path; it is 0 when
            ' the ZJC threshold was not positive.
            If CGSplitMethod.mode = g_cStrTrue Then
                calcResult.formula = cStrLeft & calcResult.formula & cStrRight & cStrMultiply & coefficient
                calcResult.result = calcResult.result * coefficient
            End If
        End If
        ' Reached on every path except full-height mode, graph mode and the rule-name branch,
        ' which adds its own check content before exiting. The objects recorded in curColDifObj
        ' are listed against this column.
        GetDedectionsCheckContent(curEle, curColDifObj, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
