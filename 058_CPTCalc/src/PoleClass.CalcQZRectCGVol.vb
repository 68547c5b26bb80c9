' Computes a rectangular pole's over-height concrete volume and writes the formula text, numeric
' result, remark and characteristic into the ByRef calcResult. The single method first works out
' the base height, then collects the intersecting components that each rule name in arrRule asks
' to deduct. It then picks one of three paths: an add-floor rule, a per-level split handled by
' CalcQZSplitCGVol, or a threshold path. The threshold path subtracts either solid-intersection
' volumes or area-based deductions. Sizes are in millimetres throughout, so products are divided
' by 1000 per dimension to give metres and cubic metres.
Imports CPTCalc.PubModule
Imports Autodesk.Revit.DB
Imports CadLib
Imports Func
Imports System.Math
Imports RevitLib
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib
Imports RevitCXConversionLib
Imports Autodesk.Revit.DB.Structure
Imports ComponentLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "剔除相交的扣减柱子的基本体积并返回基本体积"

#Region "计算矩形柱的超高体积"
    ''' <summary>
    ''' 计算矩形柱的超高体积
    ''' </summary>
    Private Sub CalcQZRectCGVol(ByVal elem As Autodesk.Revit.DB.Element, ByVal cursolid As Autodesk.Revit.DB.Solid,
            ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
            ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod,
            ByVal CGSplitMethod As CalcMethod, ByVal curXGAreaObj As GraphicsBlock,
            ByVal thickestBoardPly As Double, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        '计算基本体积
        Dim JBUpHeight As Integer = upheight - zcDownHeight
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            Dim absUpHeight As Integer = 0
            Dim dnHeight As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, absUpHeight, dnHeight)
            JBUpHeight = absUpHeight - dnHeight
        End If
        '计算超高体积
        If CGVolMethod.mode <> ConstNoCalc Then
            ' CGCondition (the over-height threshold) and ZJCCondition (used to count added
            ' floors) are read by every branch below. They are passed into this call together with
            ' zcHeight.
            Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            Dim volElems As New PoleVolInterElem
            Dim XGareaObj As GraphicsBlock = Nothing
            Dim XGarea As Double = 0
            Dim isCutBoardVol As Boolean = False
            Dim isContainDeduct As Boolean = False
            Dim thickestBoardVol As Double = 0
            Dim cgValue As Double = 0
            Dim isCG As Boolean = False
            ' colSubInterCGVol is handed to the deduction helpers and finally to
            ' GetDedectionsCheckContent, so whatever the helpers add to it shows up in the
            ' deduction check.
            Dim colSubInterCGVol As New Collection
            ' With ConstNoSplit the threshold is not subtracted from the height (cgValue = 0). Any
            ' other mode subtracts CGCondition and passes isCG = True to the board-thickness
            ' helper.
            If CGVolMethod.mode = ConstNoSplit Then
                cgValue = 0
                isCG = False
            Else
                cgValue = CGCondition
                isCG = True
            End If
            ' Each rule name present in arrRule fills one collection in volElems. Where the code
            ' filters by intersection with curEle and finds a hit, isCutBoardVol is set, which
            ' later selects the solid-boolean deduction path over the area path. A null or empty
            ' arrRule leaves volElems empty and isCutBoardVol False.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                '相交构件荷载
                If arrRule.Contains(XGRuleName) Then
                    isContainDeduct = True
                    XGareaObj = curXGAreaObj
                    '当截面积大于标注的孔洞时，截面积=截面积-孔洞
                    volElems.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    ' A non-standard XG forces the solid path even when no XG element intersects
                    ' the pole.
                    If isNotStanderXG OrElse (volElems.colInterXG IsNot Nothing AndAlso volElems.colInterXG.Count > 0) Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(ZMRuleName) Then
                    volElems.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    '如果有交叉构件，才会计算钢筋暗梁超高工程量
                    If volElems.colInterZM IsNot Nothing AndAlso volElems.colInterZM.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(ZDRuleName) Then
                    volElems.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    '如果有交叉构件，才会计算钢筋顶梁超高工程量
                    If volElems.colInterZD IsNot Nothing AndAlso volElems.colInterZD.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                ' Boards are not filtered by intersection and do not set isCutBoardVol. They only
                ' supply the thickest board ply, which the add-floor and area paths subtract from
                ' the height.
                If arrRule.Contains(FbRuleName) Then
                    volElems.colInterBoard = colFloor
                    thickestBoardVol = thickestBoardPly
                End If
                If arrRule.Contains(MTJRuleName) Then
                    volElems.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    '如果有交叉构件，才会计算钢筋模填缝超高工程量
                    If volElems.colInterMTJ IsNot Nothing AndAlso volElems.colInterMTJ.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(DLJCRuleName) OrElse arrRule.Contains(DLJC1RuleName) Then
                    volElems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    '如果有交叉构件，才会计算钢筋地梁超高工程量
                    If volElems.colInterDLJC IsNot Nothing AndAlso volElems.colInterDLJC.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(JSJRuleName) Then
                    volElems.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    '如果有交叉构件，才会计算钢筋集水井超高工程量
                    If volElems.colInterJSJ IsNot Nothing AndAlso volElems.colInterJSJ.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(JCLRuleName) Then
                    volElems.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    '如果有交叉构件，才会计算钢筋基础梁超高工程量
                    If volElems.colInterJCL IsNot Nothing AndAlso volElems.colInterJCL.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(TXJCRuleName) OrElse arrRule.Contains(TXJCRuleName1) Then
                    volElems.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    '如果有交叉构件，才会计算钢筋条形基础超高工程量
                    If volElems.colInterTXJC IsNot Nothing AndAlso volElems.colInterTXJC.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(SBJCRuleName) Then
                    volElems.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    '如果有交叉构件，才会计算钢筋设备基础超高工程量
                    If volElems.colInterSBJC IsNot Nothing AndAlso volElems.colInterSBJC.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                ' Poles, YZZ, YZL and YZB take their whole source collections unfiltered and never
                ' switch to the solid path by themselves.
                If arrRule.Contains(PoleRuleName) Then
                    volElems.colInterPole = colKQPole1
                End If
                If arrRule.Contains(YZZRuleName) Then
                    volElems.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(YZLRuleName) Then
                    volElems.colInterYZL = colYZL
                End If
                If arrRule.Contains(YZQRuleName) Then
                    ' Both the YZQ and YZNEQ rules copy into the same colInterYZQ, so when both
                    ' rules apply the two sources end up in one collection.
                    CopyCollection(colYZQ, volElems.colInterYZQ)
                End If
                If arrRule.Contains(YZNEQRuleName) Then
                    CopyCollection(colYZNEQ, volElems.colInterYZQ)
                End If
                If arrRule.Contains(YZBQRuleName) Then
                    volElems.colInterYZB = colYZB
                End If
                ' For YZYTB, YZKTB and YZLT the whole collection is assigned, and any non-empty
                ' source collection sets isCutBoardVol, whether or not its members touch this
                ' pole.
                If arrRule.Contains(YZYTBQRuleName) Then
                    volElems.colInterYZYTB = colYZYTB
                    '如果有交叉构件，才会计算钢筋圆柱圆台板超高工程量
                    If volElems.colInterYZYTB IsNot Nothing AndAlso volElems.colInterYZYTB.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(YZKTBQRuleName) Then
                    volElems.colInterYZKTB = colYZKTB
                    '如果有交叉构件，才会计算钢筋圆柱圆台板超高工程量
                    If volElems.colInterYZKTB IsNot Nothing AndAlso volElems.colInterYZKTB.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
                If arrRule.Contains(YZLTRuleName) Then
                    volElems.colInterYZLT = colYZLT
                    '如果有交叉构件，才会计算钢筋圆柱圆台板超高工程量
                    If volElems.colInterYZLT IsNot Nothing AndAlso volElems.colInterYZLT.Count > 0 Then
                        isCutBoardVol = True
                    End If
                End If
            End If
            Dim CGaddFloor As Integer = 0
            ' Add-floor path: the count of extra floors comes from GetAddfloor through CGaddFloor
            ' and is also written into the characteristic. If zcHeight or ZJCCondition is not
            ' positive, CGaddFloor stays 0.
            If curCalcRuleName.Contains(AddFloorRuleName) Then
                If zcHeight > 0 AndAlso ZJCCondition > 0 Then
                    '入数量说明
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, CGaddFloor) & vbCrLf
                    '将计算出的层数计入特征
                    calcResult.characteristic = characteristic & "計算加層次數不大於" & CStr(CGaddFloor) & "層"
                End If
                calcResult.formula = ConstStrMultiply & CTDbl(xVal / 1000) & ConstStrMultiply & CTDbl(yVal / 1000) & ConstStrMultiply _
                    & CTDbl(JBUpHeight / 1000) & "-" & CTDbl(thickestBoardVol / 1000)
                ' Worked example: 400 × 600 × (3000 − 0) / 1000³ = 0.72 m³.
                calcResult.result = xVal * yVal * (JBUpHeight - thickestBoardVol) / 1000 / 1000 / 1000
                '判断超高是否分段计算
                If CGSplitMethod.mode = ConstTheSplit Then
                    calcResult.formula = "(" & calcResult.formula & ")" & ConstStrMultiply & CStr(CGaddFloor)
                    calcResult.result *= CGaddFloor
                End If
                '计算扣减项
                Call GetDedectionsCheckContent(curEle, colSubInterCGVol, MemoryProperDataClass.CurType, countItem, calcResult)
            ElseIf CGVolMethod.mode = ConstTheLevel Then
                '计算净高扣除
                Call CalcQZSplitCGVol(elem, cursolid, zcHeight, isCutBoardVol, isContainDeduct, volElems, CGVolMethod, CGAddFloorMethod,
                                      CGSplitMethod, XGareaObj, calcResult, countItem, characteristic)
            Else
                ' Threshold path: nothing is computed unless the level height exceeds the
                ' threshold, but the deduction check below still runs either way.
                If zcHeight > CGCondition AndAlso CGVolMethod.mode <> ConstNoCalc Then
                    If ZJCCondition > 0 Then
                        calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, CGaddFloor) & vbCrLf
                        '将计算出的层数计入特征
                        calcResult.characteristic = characteristic & "計算加層次數不大於" & CStr(CGaddFloor) & "層"
                    End If
                    '如果基本体积与所有扣减项有交叉体积，就剔除所有扣减项的体积以体积作为计算工程量
                    If isCutBoardVol OrElse isGenericModel Then
                        Dim resBoardSolid As Autodesk.Revit.DB.Solid = cursolid
                        ' In split mode only the part of the solid above the threshold is
                        ' measured. The plane height is converted from millimetres to Revit's
                        ' internal feet by dividing by 304.8; for example, 0 + 3600 mm gives about
                        ' 11.81 ft. CutWithHalfSpace keeps the side toward the +Z normal.
                        If CGVolMethod.mode = ConstTheSplit Then
                            Dim boardPlane As Autodesk.Revit.DB.Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            resBoardSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, boardPlane)
                        End If
                        ' GetPoleSubVol returns each intersecting volume in cubic millimetres,
                        ' which is why every term is divided by 1000³ before it appears in the
                        ' formula or is subtracted.
                        Dim subVolElems As PoleVolInfo = GetPoleSubVol(resBoardSolid, isContainDeduct, volElems, colSubInterCGVol, countItem)
                        calcResult.formula = ConstStrMultiply & CTDbl(xVal / 1000) & ConstStrMultiply & CTDbl(yVal / 1000) & ConstStrMultiply _
                            & CTDbl(JBUpHeight / 1000) & "-" & CTDbl(cgValue / 1000) _
                            & ConstStrChaoGao & CTDbl(subVolElems.InterYZZVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterYZLVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterYZQVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterYZNEQVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterYZBVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterYZYTBVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterYZKTBVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterYZLTVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterXGVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterMTJVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterDLJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterZDVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterJSJVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterJCLVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterTXJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterSBJCVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterZMVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterPoleVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterTWallVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterGirderVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterRFQGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterBoardVol / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(subVolElems.InterMCDVol / 1000 / 1000 / 1000) & "+" & CTDbl(subVolElems.InterQLVol / 1000 / 1000 / 1000)
                        ' Result: the gross volume above the threshold minus the sum of all
                        ' intersection volumes. For example, 500 × 500 × (5000 − 3600) / 1000³ =
                        ' 0.35 m³, before deductions.
                        calcResult.result = xVal * yVal * (JBUpHeight - cgValue) / 1000 / 1000 / 1000 - (subVolElems.InterYZZVol + subVolElems.InterYZLVol +
                                             subVolElems.InterYZQVol + subVolElems.InterYZNEQVol + subVolElems.InterYZBVol + subVolElems.InterYZYTBVol + subVolElems.InterYZKTBVol + subVolElems.InterYZLTVol +
                                             subVolElems.InterXGVol + subVolElems.InterMTJVol + subVolElems.InterDLJCVol + subVolElems.InterZDVol + subVolElems.InterJSJVol + subVolElems.InterJCLVol +
                                             subVolElems.InterTXJCVol + subVolElems.InterSBJCVol + subVolElems.InterZMVol + subVolElems.InterPoleVol + subVolElems.InterTWallVol +
                                             subVolElems.InterGirderVol + subVolElems.InterBoardVol + subVolElems.InterMCDVol + subVolElems.InterRFQGirderVol + subVolElems.InterQLVol) / 1000 / 1000 / 1000
                    Else
                        ' Area path: the XG area object is wrapped with this pole's top, bottom
                        ' and element id so the helpers can clip against it. Its area is taken off
                        ' the cross-section.
                        Dim colInterXGAreaObj As New List(Of OverObjClass)
                        If XGareaObj IsNot Nothing Then
                            Dim interXGObj As New OverObjClass With {.obj = XGareaObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                            colInterXGAreaObj.Add(interXGObj)
                            XGarea = XGareaObj.CalcArea
                        End If
                        Dim dtArea As Double = 0
                        Dim ZMArea As Double = 0
                        Dim ZDArea As Double = 0
                        Dim BoardArea As Double = 0
                        Dim TxjsArea As Double = 0
                        ' GetPoleWallVolume fills dtArea, ZMArea, ZDArea, TxjsArea and BoardArea.
                        ' Despite the names, the code divides them by 1000³ like volumes in cubic
                        ' millimetres.
                        Call GetPoleWallVolume(curEle, CurGraphy, volElems.colInterYZZ, volElems.colInterYZL, volElems.colInterYZQ, Nothing, Nothing, False, 0, colInterXGAreaObj, dtArea, ZMArea,
                                               ZDArea, 0, 0, colSubInterCGVol, TxjsArea, volElems.colInterYZB, BoardArea)
                        Dim thickestInterBoardArea As Double = 0
                        Call GetPoleBoardAverPly(curEle, CurGraphy, volElems.colInterBoard, Nothing, Nothing, colInterXGAreaObj, isCG, CGCondition,
                                                       thickestInterBoardArea, 0, 0, 0, colSubInterCGVol)

                        calcResult.formula = "(" & CTDbl(xVal / 1000) & ConstStrMultiply & CTDbl(yVal / 1000) & "-" & CTDbl(XGarea / 1000 / 1000) & ")" _
                            & ConstStrMultiply & CTDbl(JBUpHeight / 1000) & "-" & CTDbl(thickestBoardVol / 1000) & "-" & CTDbl(cgValue / 1000) _
                            & ConstStrChaoGao & CTDbl(dtArea / 1000 / 1000 / 1000) & "+" & CTDbl(ZMArea / 1000 / 1000 / 1000) & "+" _
                            & CTDbl(ZDArea / 1000 / 1000 / 1000) & "+" & CTDbl(BoardArea / 1000 / 1000 / 1000) & "+" & CTDbl(TxjsArea / 1000 / 1000 / 1000)
                        ' For example, with no XG, no board and no deductions: (500 × 500 − 0) ×
                        ' (5000 − 0 − 3600) / 1000³ = 0.35 m³.
                        calcResult.result = ((xVal * yVal - XGarea) * (JBUpHeight - thickestBoardVol - cgValue) - dtArea - ZMArea - TxjsArea - ZDArea - BoardArea) / 1000 / 1000 / 1000
                    End If
                    ' Split multiplication also applies to the threshold path. CGaddFloor is 0
                    ' unless ZJCCondition was positive, so in that case the result becomes 0.
                    If CGSplitMethod.mode = ConstTheSplit Then
                        calcResult.formula = "(" & calcResult.formula & ")" & ConstStrMultiply & CStr(CGaddFloor)
                        calcResult.result *= CGaddFloor
                    End If
                End If
                '计算扣减项
                Call GetDedectionsCheckContent(curEle, colSubInterCGVol, MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        End If
    End Sub
#End Region


#End Region
End Class
