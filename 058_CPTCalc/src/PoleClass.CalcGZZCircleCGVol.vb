' Computes a cylinder-based concrete volume, in cubic metres, for a circular column, subtracting
' the volumes of intersecting elements and, in most modes, a height threshold held in
' PubModule.CGCondition. The method first uses the column mode and the current calculation rule
' name to decide whether to run at all. It then reads the column's vertical extent and gathers
' into a PoleVolInterElem the intersecting categories that the rule list asks for, and helper
' routines return the volumes to deduct. Depending on the rule name and mode, it subtracts
' aggregated wall, girder and board volumes from πr²h, subtracts per-category volumes measured
' against the column solid, or hands the whole job to CalcGZZSplitCGVol. The formula text, numeric
' result, remark and characteristic are written into calcResult, and every path except the
' delegated one ends with GetDedectionsCheckContent.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports GraphicsMathLib
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports ComponentLib
Imports ProjectXmlAndImge
Imports CommonLib
Imports CptLib


Partial Public Class PoleClass
    Inherits BaseGraphy
    '记录净高
    '混凝土，模板、模板和涂刷对象 
    '负责传递是否是常规模型的信息
#Region "柱挖孔桩"
    ''' <summary>
    ''' radius, zcHeight and the heights used inside are in millimetres, since the formula divides
    ''' them by 1000 to show metres. arrRule holds the filter codes that choose which intersecting
    ''' categories are gathered. calcResult is filled in place and keeps its incoming values on the
    ''' paths that compute nothing.
    ''' </summary>
    Private Sub CalcGZZCircleCGVol(ByVal elem As Autodesk.Revit.DB.Element, ByVal cursolid As Autodesk.Revit.DB.Solid, ByVal radius As Double, _
                                     ByVal zcHeight As Double, _
                                     ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod, _
                                     ByVal CGAddFloorMethod As CalcMethod, _
                                     ByVal CGSplitMethod As CalcMethod, ByVal curXGAreaObj As CADLib.GraphicsBlock, ByVal thickestBoardPly As Double, _
                                     ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Constant mode gives no volume here: the method returns before touching calcResult, so
        ' the later ConstantMode tests act only as repeated guards.
        If CGVolMethod.mode = ColumnMode.ConstantMode Then
            Exit Sub
        End If
        Dim curInter As New PoleVolInterElem()
        Dim isInterElem As Boolean = False
        Dim isMidCGIntersect As Boolean = False '判断钢管柱和劲性柱是否相交
        '暂定
        Dim maxfloor As Double = 0
        Dim isMaxfloor As Boolean = False
        ' maxfloor is the height, in millimetres, taken off the lower part of the cylinder in the
        ' non-split paths. It is 0 in CircleDownMode, so the full height counts; otherwise it is
        ' CGCondition as read now, before GetJLCGZJCCondition runs further down. Example:
        ' CGCondition 3600 and a height of 5000 leave 1400 mm to measure.
        If CGVolMethod.mode = ColumnMode.CircleDownMode Then
            maxfloor = 0
            isMaxfloor = False
        Else
            maxfloor = PubModule.CGCondition
            isMaxfloor = True
        End If
        '存储工程量中梁或基础等板的中间部分与柱子相交中去除部分
        Dim colGirderBoardDtl As New Collection
        ' Unless the rule name contains WAJPDown, a zero CGCondition stops the calculation. Only
        ' the deduction check runs, with an empty detail collection, and calcResult gets no
        ' formula or result.
        If Not PubModule.curCalcRuleName.Contains(SingleAddFloorMethod.WAJPDown) Then
            If PubModule.CGCondition = 0 Then
                '检查合法性
                GetDedectionsCheckContent(curEle, colGirderBoardDtl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
        End If
        ' surcg is the column height in millimetres, top minus bottom, stored as an Integer.
        Dim surcg As Integer = upheight - zcDownHeight
        ' When IsHaveCTDownPiller reports true, the height is taken instead from the absolute top
        ' and bottom elevations read back from the two zeroed locals passed to
        ' GetPoleAbsoluteUDHeight.
        If IsHaveCTDownPiller(PubModule.m_doc, PubModule.m_app, curEle) Then
            Dim poleUpHeight As Integer = 0
            Dim poleDownHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, curEle, poleUpHeight, poleDownHeight)
            surcg = poleUpHeight - poleDownHeight
        End If
        '从参数列表中查找计算规则名称
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                ' This finish-layer category and the next seven are filtered against curEle with
                ' FilterIntersectElement. Any non-empty result sets isInterElem, which later
                ' selects the solid-based deduction path.
                If arrRule.Contains(SingleColumnFilter.ZM) Then
                    '查找与柱相交的面层
                    curInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not curInter.colInterZM Is Nothing Then
                        If curInter.colInterZM.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.ZD) Then
                    '查找与柱相交的找平层
                    curInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not curInter.colInterZD Is Nothing Then
                        If curInter.colInterZD.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.MTJ) Then
                    '查找与柱相交的面砖结合层
                    curInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not curInter.colInterMTJ Is Nothing Then
                        If curInter.colInterMTJ.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                ' Either of two rule codes enables this category; TXJC and ZTTXJC below follow the
                ' same pattern.
                If arrRule.Contains(SingleColumnFilter.DLJC) OrElse arrRule.Contains(SingleColumnFilter.ZTDLJC) Then
                    '查找与柱相交的地砖结合层
                    curInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not curInter.colInterDLJC Is Nothing Then
                        If curInter.colInterDLJC.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.JCL) Then
                    '查找与柱相交的间层的
                    curInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not curInter.colInterJCL Is Nothing Then
                        If curInter.colInterJCL.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.JSJ) Then
                    '查找与柱相交的界石胶
                    curInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If Not curInter.colInterJSJ Is Nothing Then
                        If curInter.colInterJSJ.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.TXJC) OrElse arrRule.Contains(SingleColumnFilter.ZTTXJC) Then
                    '查找与柱相交的涂料类膏建层
                    curInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If Not curInter.colInterTXJC Is Nothing Then
                        If curInter.colInterTXJC.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.SBJC) Then
                    '查找与柱相交的设备夹层
                    curInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If Not curInter.colInterSBJC Is Nothing Then
                        If curInter.colInterSBJC.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                ' From here on, categories are assigned directly from the class's prepared
                ' collections rather than filtered. TWALL, girders, boards, MCD, YZZ, YZL and YZB
                ' do not set isInterElem, so on their own they leave the aggregated path in use.
                If arrRule.Contains(SingleColumnFilter.TWALL) Then
                    '查找与柱相交的填充墙
                    curInter.colInterTWall = colTwall
                End If
                ' Girders come from two sources, colGirder and colRFQGirder, and both are deducted
                ' later.
                If arrRule.Contains(SingleColumnFilter.GirderAll) Then
                    '查找与柱相交的梁
                    curInter.colInterGirder = colGirder
                    curInter.listInterRFQGirder = colRFQGirder
                End If
                If arrRule.Contains(SingleColumnFilter.UPBoardAll) Then
                    '查找与柱相交的板
                    curInter.colInterBoard = colFloor
                End If
                If arrRule.Contains(SingleColumnFilter.MCD) Then
                    '查找与柱相交的扶壁柱
                    curInter.colInterMCD = colMCD
                End If
                If arrRule.Contains(SingleColumnFilter.YZZ) Then
                    curInter.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(SingleColumnFilter.YZL) Then
                    curInter.colInterYZL = colYZL
                End If
                ' YZQ and YZNEQ are both passed to CopyCollection with colInterYZQ as the target.
                If arrRule.Contains(SingleColumnFilter.YZQ) Then
                    CopyCollection(colYZQ, curInter.colInterYZQ)
                End If
                '新增与柱相交的内嵌墙、与柱相交的圈梁
                If arrRule.Contains(SingleColumnFilter.YZNEQ) Then
                    CopyCollection(colYZNEQ, curInter.colInterYZQ)
                End If
                If arrRule.Contains(SingleColumnFilter.YZB) Then
                    curInter.colInterYZB = colYZB
                End If
                ' YZYTB, YZKTB and YZLT are assigned directly but, unlike the direct assignments
                ' above, do set isInterElem when non-empty.
                If arrRule.Contains(SingleColumnFilter.YZYTB) Then
                    curInter.colInterYZYTB = colYZYTB
                    If Not curInter.colInterYZYTB Is Nothing Then
                        If curInter.colInterYZYTB.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.YZKTB) Then
                    curInter.colInterYZKTB = colYZKTB
                    If Not curInter.colInterYZKTB Is Nothing Then
                        If curInter.colInterYZKTB.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                If arrRule.Contains(SingleColumnFilter.YZLT) Then
                    curInter.colInterYZLT = colYZLT
                    If Not curInter.colInterYZLT Is Nothing Then
                        If curInter.colInterYZLT.Count > 0 Then
                            isInterElem = True
                        End If
                    End If
                End If
                ' Ring-beam data is attached only when both QL codes are present in the rule list.
                If arrRule.Contains(SingleColumnFilter.QLWithTopGuide) AndAlso arrRule.Contains(SingleColumnFilter.itemDescriptionQLTopGuide) Then
                    curInter.colInterQL = colQl
                End If
            End If
        End If
        'S = Pi*r2*H-V1-V2-V3…… V1、V2、V3为与模板相交构件求体积方法 
        '扣除与柱相关的所有构件并返回面积 上限、下限
        Dim colDownBroadHeight As List(Of OverObjClass) = Nothing
        ' Each deduction starts at zero, so any deduction the helper calls below leave unchanged
        ' drops out of the subtraction. Volumes are in cubic millimetres and are turned into cubic
        ' metres by three divisions by 1000.
        Dim borderFloor As Double = 0
        Dim allwallVol As Double = 0
        Dim allgirderVol As Double = 0
        Dim allJSAVol As Double = 0
        Dim alljcbVol As Double = 0
        Dim ylnqVol As Double = 0
        ' GetGZZWallVolume receives the wall and YZ categories along with isMaxfloor and
        ' CGCondition. It runs before GetPoleBoardAverPly, which is then handed the
        ' colDownBroadHeight list. colGirderBoardDtl goes on to GetPoleBoardAverPly and to the
        ' final deduction check.
        GetGZZWallVolume(curEle, CurGraphy, curInter.colInterYZZ, curInter.colInterYZL, curInter.colInterYZQ, curInter.colInterTWall, _
                       isMaxfloor, PubModule.CGCondition, colDownBroadHeight, borderFloor, allwallVol, allgirderVol, _
                       allJSAVol, colGirderBoardDtl, ylnqVol, curInter.colInterYZB, alljcbVol)
        ' ZJDeltaVol, isZJIntersect, WABVol and GRCVol go to GetPoleBoardAverPly together with the
        ' board, girder, ring-beam and MCD categories. Its return value realFloor is a height in
        ' millimetres taken off the cylinder height. GetJLCGZJCCondition is then given zcHeight,
        ' CGCondition and ZJCCondition before the added-floor tests read them.
        Dim ZJDeltaVol As Double = 0
        Dim isZJIntersect As Boolean = False
        Dim WABVol As Double = 0
        Dim GRCVol As Double = 0
        '计算与板相交梁所占的体积
        Dim realFloor As Double = GetPoleBoardAverPly(curEle, CurGraphy, curInter.colInterBoard, curInter.colInterGirder, curInter.listInterRFQGirder, colDownBroadHeight, _
                             isMaxfloor, PubModule.CGCondition, 0, 0, ZJDeltaVol, 0, isZJIntersect, colGirderBoardDtl, _
                             curInter.colInterQL, WABVol, curInter.colInterMCD, GRCVol)
        '计算主卡层工程量
        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
        ' multiSingle starts at 0 and is handed only to GetAddfloor. The split multiplication
        ' further down uses whatever value it holds at that point.
        Dim multiSingle As Integer = 0
        '计算增加楼层高增
        If PubModule.curCalcRuleName.Contains(SingleAddFloorMethod.WAJPDownUp) Then
            ' Added-floor text is written only when zcHeight exceeds CGCondition and ZJCCondition
            ' is positive. GetAddfloor's text is appended to any existing remark. The
            ' characteristic is rebuilt from the caller's characteristic, "*", multiSingle and the
            ' AddedFloor suffix.
            If zcHeight > PubModule.CGCondition Then
                If CGVolMethod.mode <> ColumnMode.ConstantMode Then
                    If PubModule.ZJCCondition > 0 Then
                        '计算增加楼层 
                        calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, multiSingle) & AdddedFloorMemo
                        calcResult.characteristic = characteristic & "*" & multiSingle & AddedFloor
                    End If
                End If
            End If
            ' In this branch the gross cylinder height is surcg minus realFloor only, without
            ' maxfloor, and each aggregated deduction appears as its own subtraction. Lengths are
            ' shown in metres and volumes in cubic metres.
            calcResult.formula = "Π* " & _
                               CTDbl(radius / 1000) & "*" & _
                               CTDbl(radius / 1000) & "*(" & _
                               CTDbl(surcg / 1000) & _
                               "-" & CTDbl(realFloor / 1000) & _
                               ")-" & CTDbl(borderFloor / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(allwallVol / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(allgirderVol / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(alljcbVol / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(ylnqVol / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(allJSAVol / 1000 / 1000 / 1000) & _
                               "-" & CTDbl(ZJDeltaVol / 1000 / 1000 / 1000) & _
                                              "-" & CTDbl(WABVol / 1000 / 1000 / 1000) & _
                                              "-" & CTDbl(GRCVol / 1000 / 1000 / 1000)
            ' The numeric result uses 3.14 for π, while the text shows Π. Example: radius 500,
            ' surcg 4000, realFloor 200 and no deductions give 500*500*3.14*3800/1e9 = 2.983 m³.
            calcResult.result = (radius * radius * 3.14 * (surcg - realFloor) - borderFloor - allwallVol - ylnqVol - allgirderVol - alljcbVol - allJSAVol - ZJDeltaVol - WABVol - GRCVol) / 1000 / 1000 / 1000
            ' In split mode the single-floor volume is multiplied by multiSingle and the formula
            ' is wrapped to show that factor. If GetAddfloor was not reached, the factor is still
            ' the initial 0.
            If CGSplitMethod.mode = ApplyMode.SplitMode Then
                '计算增加楼层 
                calcResult.formula = "分层算量*" & calcResult.formula & "*分层数" & multiSingle
                calcResult.result *= multiSingle
            End If
            '检查合法性
            GetDedectionsCheckContent(curEle, colGirderBoardDtl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        Else
            ' ColumnMode.SplitMode hands everything, including the gathered intersections and
            ' flags, to CalcGZZSplitCGVol. This path skips the deduction check at the end of the
            ' method.
            If CGVolMethod.mode = ColumnMode.SplitMode Then
                '分层算量
                CalcGZZSplitCGVol(elem, cursolid, zcHeight, isInterElem, isMidCGIntersect, curInter, CGVolMethod, _
                                  CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic)
            Else
                '计算增加楼层高增
                If zcHeight > PubModule.CGCondition AndAlso CGVolMethod.mode <> ColumnMode.ConstantMode Then
                    ' Inside this block zcHeight exceeds CGCondition. A column no taller than
                    ' CGCondition gets no formula or result here, and only the check at the end
                    ' runs. The added-floor text is written as in the WAJPDownUp branch.
                    If PubModule.ZJCCondition > 0 Then
                        '计算增加楼层 
                        calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, multiSingle) & AdddedFloorMemo
                        calcResult.characteristic = characteristic & "*" & multiSingle & AddedFloor
                    End If
                    ' A finish-layer hit, a YZYTB, YZKTB or YZLT hit, or a generic model selects
                    ' the solid-based path, where GetPoleSubVol measures each category against the
                    ' column solid. Otherwise the aggregated helper volumes are subtracted.
                    If isInterElem OrElse isGenericModel Then
                        '截断实体,如果是统一计算
                        Dim cutsolid As Autodesk.Revit.DB.Solid = cursolid
                        ' When this mode check matches, the solid is trimmed to the part above the
                        ' threshold before measuring, so intersections below the threshold are not
                        ' deducted.
                        If CGVolMethod.mode = ApplyMode.SplitMode Then
                            '如果是分层算量
                            Dim curPlane As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                            cutsolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curPlane)
                        End If
                        '获取与所有柱相关的构件的体积
                        Dim interVolInfo As PoleVolInfo = GetPoleSubVol(cutsolid, isMidCGIntersect, curInter, colGirderBoardDtl, countItem)
                        ' Gross height here is surcg minus maxfloor, not realFloor, and each
                        ' PoleVolInfo category is listed as its own subtraction in cubic metres.
                        calcResult.formula = "Π* " & _
                                CTDbl(radius / 1000) & "*" & _
                                CTDbl(radius / 1000) & "*(" & _
                                CTDbl(surcg / 1000) & _
                                "-" & CTDbl(maxfloor / 1000) & _
                                  ")-" & CTDbl(interVolInfo.InterYZZVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZLVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZQVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZBVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZYTBVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZKTBVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterYZLTVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterXGVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterZDVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterZMVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterMTJVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterDLJCVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterJSJVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterJCLVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterTXJCVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterSBJCVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterTWallVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterGirderVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterBoardVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterMCDVol / 1000 / 1000 / 1000) & _
                                                 "-" & CTDbl(interVolInfo.InterQLVol / 1000 / 1000 / 1000)
                        ' The gross cylinder and the summed intersection volumes are converted to
                        ' cubic metres separately, and the sum covers the same categories as the
                        ' formula text. Example: radius 500, surcg 5000 and maxfloor 3600 give
                        ' 3.14*0.25*1.4 ≈ 1.099 m³ before deductions.
                        calcResult.result = radius * radius * 3.14 * (surcg - maxfloor) / 1000 / 1000 / 1000 - (interVolInfo.InterYZZVol + interVolInfo.InterYZLVol + interVolInfo.InterYZQVol + interVolInfo.InterYZNEQVol + _
                                               interVolInfo.InterYZBVol + interVolInfo.InterYZYTBVol + interVolInfo.InterYZKTBVol + interVolInfo.InterYZLTVol + _
                                               interVolInfo.InterXGVol + interVolInfo.InterZDVol + interVolInfo.InterZMVol + _
                                               interVolInfo.InterTWallVol + interVolInfo.InterGirderVol + interVolInfo.InterRFQGirderVol + interVolInfo.InterBoardVol + interVolInfo.InterMCDVol + interVolInfo.InterJSJVol + _
                                               interVolInfo.InterQLVol + interVolInfo.InterMTJVol + interVolInfo.InterDLJCVol + interVolInfo.InterJCLVol + interVolInfo.InterTXJCVol + _
                                               interVolInfo.InterSBJCVol) / 1000 / 1000 / 1000
                    Else
                        '计算体积
                        If isZJIntersect Then
                            ' Gross height here takes both realFloor and maxfloor off surcg, and
                            ' the aggregated deductions follow in the same order as in the
                            ' WAJPDownUp formula.
                            calcResult.formula = "Π* " & _
                                CTDbl(radius / 1000) & "*" & _
                                CTDbl(radius / 1000) & "*(" & _
                                CTDbl(surcg / 1000) & _
                                "-" & CTDbl(realFloor / 1000) & _
                                "-" & CTDbl(maxfloor / 1000) & _
                                ")-" & CTDbl(borderFloor / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allwallVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allgirderVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(alljcbVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(ylnqVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allJSAVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(ZJDeltaVol / 1000 / 1000 / 1000) & _
                                                   "-" & CTDbl(WABVol / 1000 / 1000 / 1000) & _
                                                   "-" & CTDbl(GRCVol / 1000 / 1000 / 1000)
                        Else
                            ' This text follows the same layout, so the formula looks the same
                            ' whether or not isZJIntersect is set; ZJDeltaVol appears in both.
                            calcResult.formula = "Π* " & _
                                CTDbl(radius / 1000) & "*" & _
                                CTDbl(radius / 1000) & "*(" & _
                                CTDbl(surcg / 1000) & _
                                "-" & CTDbl(realFloor / 1000) & _
                                "-" & CTDbl(maxfloor / 1000) & _
                                ")-" & CTDbl(borderFloor / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allwallVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allgirderVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(alljcbVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(ylnqVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(allJSAVol / 1000 / 1000 / 1000) & _
                                "-" & CTDbl(ZJDeltaVol / 1000 / 1000 / 1000) & _
                                                   "-" & CTDbl(WABVol / 1000 / 1000 / 1000) & _
                                                   "-" & CTDbl(GRCVol / 1000 / 1000 / 1000)
                        End If
                        ' Example: radius 500, surcg 5000, realFloor 200, maxfloor 3600 and no
                        ' deductions give 250000*3.14*1200/1e9 = 0.942 m³.
                        calcResult.result = (radius * radius * 3.14 * (surcg - realFloor - maxfloor) - borderFloor - allwallVol - ylnqVol - allgirderVol - alljcbVol - allJSAVol - ZJDeltaVol - WABVol - GRCVol) / 1000 / 1000 / 1000
                    End If
                    ' The split factor applies to whichever of the two volumes was computed above,
                    ' using multiSingle as the added-floor step left it.
                    If CGSplitMethod.mode = ApplyMode.SplitMode Then
                        '计算增加楼层 
                        calcResult.formula = "分层算量*" & calcResult.formula & "*分层数" & multiSingle
                        calcResult.result *= multiSingle
                    End If
                End If
                '检查合法性
                GetDedectionsCheckContent(curEle, colGirderBoardDtl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            End If
        End If
    End Sub


#End Region
End Class
