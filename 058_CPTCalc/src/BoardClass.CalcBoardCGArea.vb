' Computes the formwork area of one board element and writes both the number and a readable
' formula into calcResult. The rule strings in arrRule choose which of the class's element
' collections go into a BoardInterElem and set the flags that steer the rest of the method. A
' height, thickness and mode guard decides whether anything is computed at all. Standard boards
' with xs near 1 and no hole-type hits subtract helper-computed totals from the given area; every
' other case sums the bottom, side and hole-wall faces and subtracts the modules that
' GetIntersectModule finds on them, optionally after cutting the solid with a horizontal plane.
' Both paths may add the Slab faces, multiply by the split count and record check content, and one
' colSlabInterModule instance is handed to every helper in turn.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual

Imports System.Math
Imports CptLib


Partial Public Class BoardClass
    Inherits BaseGraphy


#Region "计算板面上的模板面积"

    ''' <summary>
    ''' 计算板面上的模板面积
    ''' </summary>
    ''' <param name="tempAreastr">临时变量，板面积的值</param>
    ''' <param name="len">长度</param>
    ''' <param name="isStander">是否是第一个结果</param>
    ''' <param name="xs">系数</param>
    ''' <param name="IsMultiDraw">是否多图元绘制</param>
    Public Sub CalcBoardCGArea(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, ByVal tempAreastr As String, ByVal len As Double, ByVal isStander As Boolean, _
                                         ByVal xs As Double, ByVal IsMultiDraw As Boolean, ByVal bottomArea As Double, ByVal listBottomFace As List(Of Face), _
                                         ByVal sideArea As String, ByVal listSideFace As List(Of Face), _
                                         ByVal holeSideArea As String, ByVal listHoleSideFace As List(Of Face), _
                                         ByVal slabSolid As Solid, ByVal slabBottomArea As String, ByVal listSlabBottomFace As List(Of Face), _
                                         ByVal slabSideArea As String, ByVal listSlabSideFace As List(Of Face), _
                                         ByVal zcHeight As Double, ByVal zcHeightCondition As Double, _
                                         ByVal plyCondition As Double, _
                                         ByVal arrRule As ArrayList, ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection, _
                                         ByVal colDGParam As Collection, _
                                         ByVal mbPoleCondition As Double, ByVal mbHoleCondition As Double, ByVal cgAreaMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod, ByVal isUltra As Boolean, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        '设置了厚度才计算模板，厚度小于200的才计算模板
        If zcHeight <= zcHeightCondition AndAlso zcHeight > CGCondition And plyCondition >= Ply AndAlso cgAreaMethod.mode <> "扣除" Then
            ' Work happens only when zcHeight lies above CGCondition and at most at
            ' zcHeightCondition, plyCondition is at least the member Ply, and cgAreaMethod.mode is
            ' not "扣除"; otherwise calcResult is returned exactly as passed in. Example: with
            ' CGCondition 300 and zcHeightCondition 3000, a zcHeight of 2800 passes, but a
            ' zcHeight of exactly 300 fails because the lower bound is strict.
            Dim myInterElement As New BoardInterElem
            ' Becomes true once any rule below that sets it finds a non-empty collection. A true
            ' value keeps the method out of the standard branch, so the total-formwork branch runs
            ' instead.
            Dim hasGCGirder As Boolean = False
            '室内柱孔集合
            Dim colInterZKPole As Collection = Nothing
            ' Both pole collections stay Nothing unless their rule is listed. Afterwards they are
            ' passed together with myInterElement.colInterPole to AddTwoCollection.
            Dim colInterZQPole As Collection = Nothing

            '室内梁孔集合
            Dim colInterZLGirder As Collection = Nothing
            Dim colInterZCGirder As Collection = Nothing
            Dim colInterZKGirder As Collection = Nothing
            ' The four beam collections stay Nothing unless their rule is listed. They are later
            ' paired into myInterElement.colInterGirder through two AddTwoCollection calls.
            Dim colInterZDGirder As Collection = Nothing

            ' Set only by "增加加强筋". When it stays false, the reinforcement area is later moved into
            ' the hole area instead of appearing as its own term.
            Dim isDesignZ As Boolean = False
            ' Defaults to the hole parameter collection and is switched to colJSJParam only by
            ' "增加加强筋". This is the collection that CalcGirderAndTWallArea receives.
            Dim xcolJSJParam As Collection = colJSJHoleParam
            ' Stays Nothing unless "增加斜支撑" is listed, and is then passed on to
            ' CalcGirderAndTWallArea.
            Dim xcolDGParam As Collection = Nothing
            ' One instance is threaded through GetBoardSideArea, CalcGirderAndTWallArea,
            ' GetIntersectModule, GetSlabIntersectModule, GetBoardOverAreaByEntity and
            ' GetDedectionsCheckContent. Whatever earlier helpers leave in it is therefore what
            ' the final check content sees.
            Dim colSlabInterModule As New Collection

            '是否扣除孔洞的标记
            Dim isDeductHole As Boolean = False
            ' Set by "扣除构造柱". In both branches it decides whether the hole-wall faces in
            ' listHoleSideFace and their area take part in the result.
            Dim isDGSide As Boolean = False
            ' Set by "扣除砖墙构造柱马牙槎". It decides whether side faces and side areas of the board and
            ' of the Slab are included, and whether GetBoardSideArea runs in the standard branch.
            Dim isZjs As Boolean = False
            ' Set by any of the four beam rules. Without it, the standard branch zeroes
            ' dblGirderArea after CalcGirderAndTWallArea.
            Dim hasGirder As Boolean = False
            ' Set by "Slab打胶". It triggers the Slab bottom-face section after either branch.
            Dim isSlabSide As Boolean = False
            ' Each rule is an exact string tested with ArrayList.Contains, so spelling and
            ' punctuation must match. A Nothing or empty arrRule leaves every flag false and every
            ' collection at its initial value.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                '室内柱孔
                If arrRule.Contains("室内柱孔") Then
                    ' Pole, ball, wall, board and similar collections are taken whole from the
                    ' class fields with no intersection filtering, and none of them affects
                    ' hasGCGirder.
                    colInterZKPole = colKPole
                End If
                If arrRule.Contains("室内球孔") Then
                    colInterZQPole = colQPole
                End If
                '室内钢筋孔洞
                If arrRule.Contains("扣除钢筋孔洞") Then
                    ' Only the part of colZD that FilterIntersectElement returns for curEle is
                    ' kept, and a non-empty result sets hasGCGirder. The next six hole rules
                    ' follow the same pattern with their own collections.
                    myInterElement.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If myInterElement.colInterZD IsNot Nothing AndAlso myInterElement.colInterZD.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                If arrRule.Contains("扣除预留孔洞") Then
                    myInterElement.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                    If myInterElement.colInterMTJ IsNot Nothing AndAlso myInterElement.colInterMTJ.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                If arrRule.Contains("扣除管道洞") Then
                    myInterElement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If myInterElement.colInterJCL IsNot Nothing AndAlso myInterElement.colInterJCL.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                ' Either of the two rule names enables this collection. It is filtered once even
                ' if both names are listed.
                If arrRule.Contains("扣除填芯孔洞(其他穿墙孔洞)") OrElse arrRule.Contains("扣除填芯孔洞(管道洞)") Then
                    myInterElement.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If myInterElement.colInterTXJC IsNot Nothing AndAlso myInterElement.colInterTXJC.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                If arrRule.Contains("扣除水泵接口(其他穿墙孔洞)") Then
                    myInterElement.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If myInterElement.colInterSBJC IsNot Nothing AndAlso myInterElement.colInterSBJC.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                ' Either of the two rule names enables this collection, so a single filter call
                ' covers both.
                If arrRule.Contains("扣除单梁(其他穿墙孔洞)") OrElse arrRule.Contains("扣除单梁(管道洞)") Then
                    myInterElement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If myInterElement.colInterDLJC IsNot Nothing AndAlso myInterElement.colInterDLJC.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                If arrRule.Contains("扣除止水螺杆洞") Then
                    myInterElement.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If myInterElement.colInterZM IsNot Nothing AndAlso myInterElement.colInterZM.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                ' colHJD is assigned without FilterIntersectElement and does not touch
                ' hasGCGirder, so arc holes never force the total-formwork branch.
                If arrRule.Contains("扣除弧形洞") Then
                    myInterElement.colInterHJD = colHJD
                End If
                If arrRule.Contains("扣除板洞") Then
                    ' The floor collection and both cross-board collections are stored together.
                    ' The board-hole deductions later read colInterBoard.
                    myInterElement.colInterBoard = colFloor
                    myInterElement.colInterBoard1 = colCrossBoard1
                    myInterElement.colInterBoard2 = colCrossBoard2
                End If
                ''''塔吊基础暂时特殊处理
                If arrRule.Contains("扣除孔洞") Then
                    ' isDeductHole gates GetBoardHoleArea in the standard branch and decides
                    ' whether dblHoleArea survives to the result. holeSolid is stored on
                    ' myInterElement for the module queries.
                    isDeductHole = True
                    myInterElement.holeSolid = holeSolid
                End If
                If arrRule.Contains("扣除砖墙") Then
                    myInterElement.colInterTWall = colTwall
                End If
                '室内梁模板扣除
                If arrRule.Contains("扣除主梁") Then
                    ' Each of the four beam rules below also sets hasGirder.
                    colInterZLGirder = colLGirder
                    hasGirder = True
                End If
                If arrRule.Contains("扣除次梁") Then
                    colInterZCGirder = colCGirder
                    hasGirder = True
                End If
                If arrRule.Contains("扣除抗震梁(腰梁)") Then
                    colInterZKGirder = colKGirder
                    hasGirder = True
                End If
                If arrRule.Contains("扣除构造柱梁") Then
                    colInterZDGirder = colDGirder
                    hasGirder = True
                End If
                If arrRule.Contains("扣除构造柱") Then
                    ' Only a flag is set here. No collection is assigned, because this rule
                    ' controls face selection, not element deductions.
                    isDGSide = True
                End If
                If arrRule.Contains("扣除砖墙构造柱马牙槎") Then
                    isZjs = True
                End If
                If arrRule.Contains("扣除零散砼") Then
                    myInterElement.colInterLJY = colLJY
                End If
                If arrRule.Contains("增加加强筋") Then
                    isDesignZ = True
                    ' The reinforcement rule swaps in colJSJParam and stores colJSJ. The same rule
                    ' also sets isDesignZ, which keeps the reinforcement term separate in the
                    ' standard formula.
                    xcolJSJParam = colJSJParam
                    myInterElement.colInterJsj = colJSJ
                End If
                If arrRule.Contains("增加斜支撑") Then
                    xcolDGParam = colDGParam
                    myInterElement.colInterDG = colDG
                End If
                'Slab边模板扣除量
                If arrRule.Contains("Slab打胶") Then
                    isSlabSide = True
                    ' All three Slab edge collections are stored on myInterElement. Only
                    ' colInterSlabEdge is passed directly to GetBoardSideArea and
                    ' CalcGirderAndTWallArea.
                    myInterElement.colInterSlabEdge = colSlabEdge1
                    myInterElement.colInterSlabEdge2 = colSlabEdge2
                    myInterElement.colInterSlabEdge3 = colSlabEdge3
                End If
                ' Must run after every rule above has had its chance to fill the pole and beam
                ' locals. Both girder calls write to the same myInterElement.colInterGirder
                ' target.
                AddTwoCollection(colInterZKPole, colInterZQPole, myInterElement.colInterPole)

                AddTwoCollection(colInterZLGirder, colInterZCGirder, myInterElement.colInterGirder)
                AddTwoCollection(colInterZKGirder, colInterZDGirder, myInterElement.colInterGirder)
                '室内钢模集合
                If arrRule.Contains("扣除圆柱钢模") Then
                    myInterElement.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("扣除圆柱木模") Then
                    myInterElement.colInterYZL = colYZL
                End If
                If arrRule.Contains("扣除三角板钢模") Then
                    ' Both steel-form rules copy into the same myInterElement.colInterYZQ through
                    ' CopyCollection.
                    CopyCollection(colYZQ, myInterElement.colInterYZQ)
                End If
                If arrRule.Contains("扣除不能用型钢的钢模的Ⅱ") Then
                    CopyCollection(colYZNEQ, myInterElement.colInterYZQ)
                End If
                If arrRule.Contains("扣除扇形板钢模") Then
                    myInterElement.colInterYZB = colYZB
                End If
                '室内钢筋造孔洞的模数
                If arrRule.Contains("扣烟筒钢筋洞模数") Then
                    myInterElement.colInterYZYTB = colYZYTB
                    ' Unlike the filtered hole rules, these three collections are assigned whole
                    ' without FilterIntersectElement. They still set hasGCGirder whenever they are
                    ' non-empty.
                    If myInterElement.colInterYZYTB IsNot Nothing AndAlso myInterElement.colInterYZYTB.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                '室内刚性构件造孔洞的模数
                If arrRule.Contains("扣刚性构件洞模数") Then
                    myInterElement.colInterYZKTB = colYZKTB
                    If myInterElement.colInterYZKTB IsNot Nothing AndAlso myInterElement.colInterYZKTB.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
                '室内钢筋洞每边长度
                If arrRule.Contains("扣除钢筋洞") Then
                    myInterElement.colInterYZLT = colYZLT
                    If myInterElement.colInterYZLT IsNot Nothing AndAlso myInterElement.colInterYZLT.Count > 0 Then
                        hasGCGirder = True
                    End If
                End If
            End If

            '只有不带孔洞时才使用板旁边的模板
            If isStander AndAlso Abs(xs - 1) < 0.0001 AndAlso hasGCGirder = False Then
                '获取孔洞壁面积
                Dim colHoleDoorArea As Collection = Nothing
                ' Standard branch: reached only when isStander is true, xs is within 0.0001 of 1,
                ' and hasGCGirder stayed false. The accumulated areas here are on a scale
                ' 1000*1000 times the result and are divided down in the final expression.
                Dim tempCrossSideAreas As String = ""
                ' Stays 0 unless isZjs is set. It is added after the xs scaling, so it is never
                ' multiplied by xs.
                Dim dblSlabSideArea As Double = 0
                Dim slabSideStr As String = ""
                '如果是用了包边的方式计算板旁边的面积
                If isZjs Then
                    Dim SideLenInfoStr As String = ""
                    ' Besides returning the side area, GetBoardSideArea is given SideLenInfoStr
                    ' and slabSideStr, which the formula text uses later. It reads the
                    ' intersecting collections gathered above.
                    dblSlabSideArea = GetBoardSideArea(curEle, myInterElement.colInterYZL, myInterElement.colInterGirder, xs, myInterElement.colInterBoard, myInterElement.colInterPole, myInterElement.colInterTWall, myInterElement.colInterHJD, myInterElement.colInterSlabEdge, SideLenInfoStr, slabSideStr, colSlabInterModule, myInterElement.colInterYZQ, myInterElement.colInterYZB, myInterElement.colInterYZZ)
                    ' The side text is built only when the side area exceeds 1. It starts with len
                    ' and boardPly each divided by 1000, so len 6000 and boardPly 120 contribute 6
                    ' and 0.12.
                    If dblSlabSideArea > 1 Then
                        tempCrossSideAreas = "+" & CTDbl(len / 1000) & "*" & CTDbl(boardPly / 1000) & "（" & SideLenInfoStr & "]"
                    End If
                End If
                Dim colInterZMGJMS As Collection = Nothing
                Dim dblYzzArea As Double = 0
                Dim dblYzlArea As Double = 0
                Dim dblYzqArea As Double = 0
                Dim dblYzneqArea As Double = 0
                Dim dblYzbArea As Double = 0
                ' Every per-category Double below starts at 0. Only the helpers that receive them,
                ' or the hole-wall step, change their values.
                Dim tempHoleareaStr As String = ""
                Dim dblPoleArea As Double
                Dim dblHjdArea As Double
                Dim dblGirderArea As Double
                Dim dblTWallArea As Double
                Dim dblLjyArea As Double
                Dim dblSlabEdgeArea As Double
                Dim dblJsjArea As Double
                Dim dblDgArea As Double
                Dim dblHoleArea As Double
                Dim dblSlabHoleWidth As Double '孔洞宽度
                ' The hole area is measured only when "扣除孔洞" was listed. hZLDPLen multiplied by
                ' Ply becomes dblSlabHoleWidth, which the result adds back; hZLDPLen 8000 with Ply
                ' 0.2 gives 1600.
                If isDeductHole Then
                    tempHoleareaStr = ""
                    Dim hZLDPLen As Double = 0
                    dblHoleArea = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, colHoleDoorArea, tempHoleareaStr, hZLDPLen)
                    dblSlabHoleWidth = CTDbl(hZLDPLen * Ply)
                End If
                ' The dbl* variables passed here are the ones the formula and result read
                ' afterwards. mbPoleCondition is multiplied by 1000*1000 to match the scale of
                ' those areas.
                CalcGirderAndTWallArea(myInterElement.colInterYZL, myInterElement.colInterPole, myInterElement.colInterHJD, myInterElement.colInterGirder,
                                       myInterElement.colInterTWall, myInterElement.colInterLJY, myInterElement.colInterSlabEdge,
                                       xcolJSJParam, xcolDGParam, hasGirder,
                                       colHoleDoorArea, xs, colEndCrossGirder, mbPoleCondition * 1000 * 1000,
                                       dblYzlArea, dblPoleArea, dblHjdArea, dblGirderArea, dblTWallArea, dblLjyArea, dblSlabEdgeArea, dblJsjArea, dblDgArea,
                                       colInterZMGJMS, colSlabInterModule, dblYzqArea, myInterElement.colInterYZQ, dblYzbArea, myInterElement.colInterYZB, dblYzneqArea, dblYzzArea, myInterElement.colInterYZZ)

                ' OrElse reads colInterGirder.Count only when hasGirder is true. A Nothing
                ' collection is therefore never touched when no beam rule was listed.
                If Not hasGirder OrElse myInterElement.colInterGirder.Count = 0 Then '无梁的情况不用计算梁面积
                    dblGirderArea = 0
                End If

                Dim MergeDoorList As Collection = Nothing
                ' Merges the hole door areas with colInterZMGJMS so that GetBoardOverAreaByEntity
                ' can see both.
                AddTwoCollection(colHoleDoorArea, colInterZMGJMS, MergeDoorList)

                ''''计算孔洞壁
                If isDGSide And dblHoleArea > mbHoleCondition * 1000 * 1000 Then
                    ' Runs only when isDGSide is set and the hole area exceeds mbHoleCondition
                    ' scaled by 1000*1000. GetIntersectModule values are on the result scale, the
                    ' same values the total branch subtracts directly, so each is multiplied by
                    ' 1000*1000 here; 0.25 becomes 250,000.
                    Dim mySlabSideGirder As BoardModuleInfo = Nothing
                    mySlabSideGirder = GetIntersectModule(curEle, listHoleSideFace, myInterElement, colSlabInterModule, countItem)
                    dblYzzArea += mySlabSideGirder.interYZZModule * 1000 * 1000
                    dblYzlArea += mySlabSideGirder.interYZLModule * 1000 * 1000
                    dblYzqArea += mySlabSideGirder.interYZQModule * 1000 * 1000
                    dblYzneqArea += mySlabSideGirder.interYZNEQModule * 1000 * 1000
                    dblYzbArea += mySlabSideGirder.interYZBModule * 1000 * 1000
                    dblPoleArea += mySlabSideGirder.interPoleModule * 1000 * 1000
                    dblHjdArea += mySlabSideGirder.interHJDModule * 1000 * 1000
                    dblJsjArea += mySlabSideGirder.interJSJModule * 1000 * 1000
                    dblDgArea += mySlabSideGirder.interDGModule * 1000 * 1000
                    dblGirderArea += mySlabSideGirder.interGirderModule * 1000 * 1000
                    dblTWallArea += mySlabSideGirder.interTWallModule * 1000 * 1000
                    dblLjyArea += mySlabSideGirder.interLJYModule * 1000 * 1000
                    dblSlabEdgeArea += mySlabSideGirder.interSlabEdgeModule * 1000 * 1000
                End If
                ' Without isDGSide, the hole text and the added-back width are cleared even if
                ' GetBoardHoleArea set them.
                If Not isDGSide Then
                    tempHoleareaStr = ""
                    dblSlabHoleWidth = 0
                End If
                ' The order matters. The reinforcement area is moved into the hole area before the
                ' isDeductHole check, so with both flags false it disappears entirely. Example:
                ' hole 100,000 and reinforcement 40,000 give 140,000 and 0, and then 0 and 0 when
                ' isDeductHole is false.
                If Not isDesignZ Then
                    dblHoleArea += dblJsjArea
                    dblJsjArea = 0
                End If
                If Not isDeductHole Then
                    dblHoleArea = 0
                End If
                ' The overlap area returned here is subtracted in every standard formula.
                ' GetBoardOverAreaByEntity receives the merged door list and CGCondition.
                Dim dblOverArea As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, myInterElement.colInterBoard, MergeDoorList, isUltra, CGCondition, 0, colSlabInterModule)
                '给计算特征赋值
                Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                ' Set when the area comes directly from the element's own geometry or parameters.
                ' That path skips the deduction formulas.
                Dim isGoOn As Boolean = False
                ' The same height window as the outer guard, tested again after
                ' GetJLCGZJCCondition has run.
                If zcHeight <= zcHeightCondition AndAlso zcHeight > CGCondition Then
                    ' cgQty stays 0 unless GetAddfloor sets it. With a "切割" split and ZJCCondition
                    ' not positive, the split at the end is skipped.
                    Dim cgQty As Integer = 0
                    ' GetAddfloor appends its text to remark and supplies cgQty. characteristic is
                    ' then rebuilt with a "[数量：n]" suffix.
                    If ZJCCondition > 0 Then
                        calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, cgQty) & vbCrLf
                        calcResult.characteristic = characteristic & "[数量：" & cgQty & "]"
                    End If
                    '如果相交构件是标高板、圆形板，则直接计算实体表面积
                    If Not TypeOf curEle Is Autodesk.Revit.DB.Floor Then
                        isGoOn = True
                        If TypeOf curEle Is Autodesk.Revit.DB.FootPrintRoof OrElse TypeOf curEle Is Autodesk.Revit.DB.ExtrusionRoof Then
                            ' HOST_VOLUME_COMPUTED is in cubic feet, and multiplying by 0.3048³
                            ' gives cubic metres; the thickness is likewise converted from feet to
                            ' metres. The area is volume divided by thickness, so 3 m³ at 0.15 m
                            ' gives 20 m². IIf evaluates both arms, but a Double divided by zero
                            ' gives Infinity instead of throwing, so the zero check still returns
                            ' 0. The member Ply keeps the roof thickness after this call.
                            Dim dblCurBQSV As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                            Ply = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                            Dim roofArea As Double = IIf(Ply = 0, 0, dblCurBQSV / Ply)
                            calcResult.formula = "[构件：扣洞后的面积=" & CTDbl(roofArea)
                            calcResult.result = roofArea
                        Else
                            '表面积
                            Dim areabottom As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                            calcResult.formula = "[构件：扣洞后的面积=" & CTDbl(areabottom)
                            calcResult.result = areabottom
                        End If
                    End If
                    If TypeOf curEle Is Autodesk.Revit.DB.Floor Then
                        '如果是多图元绘制，则直接取自我算量中的面积
                        If IsMultiDraw Then
                            isGoOn = True
                            Dim areabottom As Double = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                            calcResult.formula = "[构件：扣洞后的面积=" & CTDbl(areabottom)
                            calcResult.result = areabottom
                        End If
                    End If
                    ' Only Floor elements that are not multi-drawn reach the deduction formulas
                    ' below.
                    If Not isGoOn Then
                        ' The hole form adds the "扣除孔洞" term and subtracts dblHoleArea; otherwise
                        ' the hole area is left out. Example: mbHoleCondition 0.5 sets the bar at
                        ' 500,000, so a hole of 300,000 takes the form without holes.
                        If dblHoleArea > mbHoleCondition * 1000 * 1000 Then
                            ' With xs near 1, the text closes its bracket and shows the board side
                            ' lengths. Otherwise it appends "×xs" and slabSideStr without a
                            ' closing bracket.
                            If Abs(xs - 1) < 0.0001 Then
                                calcResult.formula = "[" & tempAreastr & "-扣除孔洞:" & CTDbl(dblHoleArea / 1000 / 1000) & "-" & CTDbl(dblOverArea / 1000 / 1000) & "-柱:" & CTDbl(dblYzzArea / 1000 / 1000) & "-梁:" & CTDbl(dblYzlArea / 1000 / 1000) & "-钢模Ⅰ:" &
                               CTDbl(dblYzqArea / 1000 / 1000) & "-钢模Ⅱ:" & CTDbl(dblYzneqArea / 1000 / 1000) & "-扇形圆柱:" & CTDbl(dblYzbArea / 1000 / 1000) & "-主梁:" & CTDbl(dblGirderArea / 1000 / 1000) & "-" &
                               CTDbl(dblHjdArea / 1000 / 1000) & "-砼:" & CTDbl(dblPoleArea / 1000 / 1000) & "-" & CTDbl(dblTWallArea / 1000 / 1000) & "-加强筋:" & CTDbl(dblJsjArea / 1000 / 1000) & "-斜支撑:" & CTDbl(dblDgArea / 1000 / 1000) _
                               & "-零散砼:" & CTDbl(dblLjyArea / 1000 / 1000) & "-Slab打胶:" & CTDbl(dblSlabEdgeArea / 1000 / 1000) & tempCrossSideAreas & tempHoleareaStr & "]"
                            Else
                                calcResult.formula = "[" & tempAreastr & "-扣除孔洞:" & CTDbl(dblHoleArea / 1000 / 1000) & "-" & CTDbl(dblOverArea / 1000 / 1000) & "-柱:" & CTDbl(dblYzzArea / 1000 / 1000) & "-梁:" & CTDbl(dblYzlArea / 1000 / 1000) & "-钢模Ⅰ:" &
                               CTDbl(dblYzqArea / 1000 / 1000) & "-钢模Ⅱ:" & CTDbl(dblYzneqArea / 1000 / 1000) & "-扇形圆柱:" & CTDbl(dblYzbArea / 1000 / 1000) & "-主梁:" & CTDbl(dblGirderArea / 1000 / 1000) & "-" &
                               CTDbl(dblHjdArea / 1000 / 1000) & "-砼:" & CTDbl(dblPoleArea / 1000 / 1000) & "-" & CTDbl(dblTWallArea / 1000 / 1000) & "-加强筋:" & CTDbl(dblJsjArea / 1000 / 1000) & "-斜支撑:" & CTDbl(dblDgArea / 1000 / 1000) _
                               & "-零散砼:" & CTDbl(dblLjyArea / 1000 / 1000) & "-Slab打胶:" & CTDbl(dblSlabEdgeArea / 1000 / 1000) & tempHoleareaStr & "×" & CTDbl(xs) & slabSideStr
                            End If
                            '板旁边的模板，哪都不扣需要加回去
                            calcResult.result = (area - dblYzzArea - dblYzlArea - dblYzqArea - dblYzneqArea - dblYzbArea - dblHoleArea - dblPoleArea - dblHjdArea - dblOverArea - dblGirderArea - dblTWallArea - dblJsjArea - dblSlabEdgeArea - dblDgArea - dblLjyArea + dblSlabHoleWidth) * xs / 1000 / 1000 + dblSlabSideArea / 1000 / 1000
                        Else
                            ' Same text choice as above for the case without holes, but with a
                            ' 0.00001 tolerance on xs.
                            If Abs(xs - 1) < 0.00001 Then
                                calcResult.formula = "[" & tempAreastr & "-" & CTDbl(dblOverArea / 1000 / 1000) & "-砼:" & CTDbl(dblPoleArea / 1000 / 1000) & "-柱:" & CTDbl(dblYzzArea / 1000 / 1000) & "-梁:" & CTDbl(dblYzlArea / 1000 / 1000) & "-钢模Ⅰ:" &
                           CTDbl(dblYzqArea / 1000 / 1000) & "-钢模Ⅱ:" & CTDbl(dblYzneqArea / 1000 / 1000) & "-扇形圆柱:" & CTDbl(dblYzbArea / 1000 / 1000) & "-主梁:" & CTDbl(dblGirderArea / 1000 / 1000) & "-" &
                               CTDbl(dblHjdArea / 1000 / 1000) & "-" & CTDbl(dblTWallArea / 1000 / 1000) & "-加强筋:" & CTDbl(dblJsjArea / 1000 / 1000) & "-斜支撑:" & CTDbl(dblDgArea / 1000 / 1000) _
                               & "-零散砼:" & CTDbl(dblLjyArea / 1000 / 1000) & "-Slab打胶:" & CTDbl(dblSlabEdgeArea / 1000 / 1000) & tempCrossSideAreas & tempHoleareaStr & "]"
                            Else
                                calcResult.formula = "[" & tempAreastr & "-" & CTDbl(dblOverArea / 1000 / 1000) & "-砼:" & CTDbl(dblPoleArea / 1000 / 1000) & "-柱:" & CTDbl(dblYzzArea / 1000 / 1000) & "-梁:" & CTDbl(dblYzlArea / 1000 / 1000) & "-钢模Ⅰ:" &
                           CTDbl(dblYzqArea / 1000 / 1000) & "-钢模Ⅱ:" & CTDbl(dblYzneqArea / 1000 / 1000) & "-扇形圆柱:" & CTDbl(dblYzbArea / 1000 / 1000) & "-主梁:" & CTDbl(dblGirderArea / 1000 / 1000) & "-" &
                               CTDbl(dblHjdArea / 1000 / 1000) & "-" & CTDbl(dblTWallArea / 1000 / 1000) & "-加强筋:" & CTDbl(dblJsjArea / 1000 / 1000) & "-斜支撑:" & CTDbl(dblDgArea / 1000 / 1000) _
                               & "-零散砼:" & CTDbl(dblLjyArea / 1000 / 1000) & "-Slab打胶:" & CTDbl(dblSlabEdgeArea / 1000 / 1000) & tempHoleareaStr & "×" & CTDbl(xs) & slabSideStr
                            End If
                            ' Example: area 12,000,000, deductions summing to 1,500,000, no hole
                            ' width, xs 2 and dblSlabSideArea 300,000 give
                            ' (10,500,000)×2/1,000,000 + 0.3 = 21.3.
                            calcResult.result = (area - dblYzzArea - dblYzlArea - dblYzqArea - dblYzneqArea - dblYzbArea - dblPoleArea - dblHjdArea - dblGirderArea - dblOverArea - dblTWallArea - dblJsjArea - dblSlabEdgeArea - dblDgArea - dblLjyArea + dblSlabHoleWidth) * xs / 1000 / 1000 + dblSlabSideArea / 1000 / 1000
                        End If
                    End If

                    ''如果有Slab
                    If isSlabSide Then
                        ' The Slab bottom faces are always queried, and the Slab side faces join
                        ' them only when isZjs is set. GetSlabIntersectModule receives slabSolid
                        ' as well as curEle.
                        Dim bottomFace As New List(Of Face)
                        bottomFace.AddRange(listSlabBottomFace)
                        If isZjs Then
                            bottomFace.AddRange(listSlabSideFace)
                        End If
                        Dim myCrossSlabBoard As BoardModuleInfo = GetSlabIntersectModule(curEle, slabSolid, bottomFace, myInterElement, colSlabInterModule, countItem)
                        ' slabBottomArea and slabSideArea are strings, and VB converts them to
                        ' Double when they are added to the result. Text that is not numeric
                        ' raises InvalidCastException.
                        Dim slabAreaStr As String = "[Slab底面积:" & CTDbl(slabBottomArea)
                        '加上板的底面积
                        calcResult.result += slabBottomArea
                        If isZjs Then
                            slabAreaStr = slabAreaStr & "+Slab面积:" & CTDbl(slabSideArea)
                            '加上板的旁边面积
                            calcResult.result += slabSideArea
                        End If
                        ' The text and the subtraction below cover the same 18 modules, so keep
                        ' them in step. MTJ, DLJC, ZD, JCL, TXJC and SBJC are absent here; in this
                        ' branch their rules were either unlisted or found nothing.
                        slabAreaStr = slabAreaStr & "-柱:" & CTDbl(myCrossSlabBoard.interYZZModule) & "-梁:" & CTDbl(myCrossSlabBoard.interYZLModule) & "-钢模Ⅰ:" &
                            CTDbl(myCrossSlabBoard.interYZQModule) & "-钢模Ⅱ:" & CTDbl(myCrossSlabBoard.interYZNEQModule) & "-扇形圆柱:" &
                             CTDbl(myCrossSlabBoard.interYZBModule) & _
                           "-烟筒:" & CTDbl(myCrossSlabBoard.interYZYTBModule) & _
                       "-刚性:" & CTDbl(myCrossSlabBoard.interYZKTBModule) & "-钢筋:" & CTDbl(myCrossSlabBoard.interYZLTModule) & "-钢球:" & CTDbl(myCrossSlabBoard.interZMModule) & _
                        "-砼:" & CTDbl(myCrossSlabBoard.interPoleModule) & "-弧形洞:" & CTDbl(myCrossSlabBoard.interHJDModule) & "-砖墙:" & CTDbl(myCrossSlabBoard.interTWallModule) & "-主梁:" & _
                        CTDbl(myCrossSlabBoard.interGirderModule) & "-加强筋:" & CTDbl(myCrossSlabBoard.interJSJModule) & "-斜支撑:" & CTDbl(myCrossSlabBoard.interDGModule) & "-零散砼:" &
                        CTDbl(myCrossSlabBoard.interLJYModule) & "-板洞:" & CTDbl(myCrossSlabBoard.interBoardModule) & "-Slab打胶:" & CTDbl(myCrossSlabBoard.interSlabEdgeModule)

                        ' Module values are subtracted without any 1000*1000 scaling because they
                        ' are already on the result scale.
                        calcResult.result -= (myCrossSlabBoard.interYZZModule + myCrossSlabBoard.interYZLModule + myCrossSlabBoard.interYZQModule + myCrossSlabBoard.interYZNEQModule + myCrossSlabBoard.interYZBModule + myCrossSlabBoard.interYZYTBModule +
                             myCrossSlabBoard.interYZKTBModule + myCrossSlabBoard.interYZLTModule + myCrossSlabBoard.interZMModule +
                            myCrossSlabBoard.interPoleModule + myCrossSlabBoard.interHJDModule + myCrossSlabBoard.interTWallModule + myCrossSlabBoard.interGirderModule + myCrossSlabBoard.interJSJModule + _
                         myCrossSlabBoard.interDGModule + myCrossSlabBoard.interLJYModule + myCrossSlabBoard.interBoardModule + myCrossSlabBoard.interSlabEdgeModule)

                        ' The Slab part is appended after the existing board formula, joined with
                        ' "+" and closed with "]".
                        calcResult.formula &= "+" & slabAreaStr & "]"
                    End If

                    '''切割
                    If cgSplitMethod.mode = "切割" AndAlso ZJCCondition > 0 Then
                        ' Example: with cgQty 3, a result of 12.5 becomes 37.5, and the whole
                        ' formula is wrapped as "[...]×3".
                        calcResult.formula = "[" & calcResult.formula & "]×" & cgQty
                        calcResult.result *= cgQty
                    End If
                End If

            Else '总模板
                ' Total-formwork branch: taken when isStander is false, xs is off 1, or any
                ' hole-type rule found elements.
                Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                ' cgQty stays 0 unless ZJCCondition is positive. When it is not, the "切割" split
                ' at the end is skipped.
                Dim cgQty As Integer = 0
                If ZJCCondition > 0 Then
                    ' Same count step as in the standard branch. characteristic gets the quantity
                    ' suffix only when ZJCCondition is positive.
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, cgQty) & vbCrLf
                    calcResult.characteristic = characteristic & "[数量：" & cgQty & "]"
                End If
                If cgAreaMethod.mode = "切割" Then
                    ' The plane faces +Z at height (zcDownHeight + CGCondition) in millimetres,
                    ' converted to feet by dividing by 304.8. CutWithHalfSpace keeps the part on
                    ' the positive side, that is, above the plane; 0 + 300 puts the plane at about
                    ' 0.984 ft.
                    Dim cutPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    ' CutWithHalfSpace returns a new solid, so curSolid itself stays uncut for the
                    ' module query below.
                    Dim newcutSolid As Solid = curSolid
                    newcutSolid = BooleanOperationsUtils.CutWithHalfSpace(newcutSolid, cutPlane)
                    Dim BottomNowFaces As New List(Of Face)
                    Dim areabottom As Double = 0
                    ' Each bottom face is narrowed by GetNeedDedctionFace1 against the cut solid.
                    ' A face already gathered is counted once, and areas are converted from square
                    ' feet to square metres.
                    For Each f As Face In listBottomFace
                        For Each intersectFace As Face In GetNeedDedctionFace1(f, newcutSolid)
                            '重复的面不用再计算一遍
                            Dim isHasInList As Boolean = False
                            If BottomNowFaces IsNot Nothing AndAlso BottomNowFaces.Count > 0 Then
                                For Each oritemp As Face In BottomNowFaces
                                    ' The loop does not stop at the first match. It only raises
                                    ' the flag, so the outcome is the same either way.
                                    If oritemp = intersectFace Then
                                        isHasInList = True
                                    End If
                                Next
                            End If
                            If Not isHasInList Then
                                areabottom += intersectFace.Area * 0.3048 * 0.3048
                                BottomNowFaces.Add(intersectFace)
                            End If
                        Next
                    Next

                    Dim dblSideArea As Double = 0
                    ' Side faces count only with isZjs. They are also added to BottomNowFaces so
                    ' that the module query covers them.
                    If isZjs Then
                        For Each f As Face In listSideFace
                            For Each intersectFace As Face In GetNeedDedctionFace1(f, newcutSolid)
                                dblSideArea += intersectFace.Area * 0.3048 * 0.3048
                                BottomNowFaces.Add(intersectFace)
                            Next
                        Next
                    End If


                    Dim newcurSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                    newcurSolid = BooleanOperationsUtils.CutWithHalfSpace(newcutSolid, cutPlane)
                    Dim dblHoleSideArea As Double = 0
                    Dim HoleSideFaces As New List(Of Face)
                    ' Hole-wall faces are kept in their own list because they are queried against
                    ' curEle rather than curSolid.
                    If isDGSide Then
                        For Each f As Face In listHoleSideFace
                            For Each intersectFace As Face In GetNeedDedctionFace1(f, newcurSolid)
                                dblHoleSideArea += intersectFace.Area * 0.3048 * 0.3048
                                HoleSideFaces.Add(intersectFace)
                            Next
                        Next
                    End If

                    ' Bottom and side faces are queried against curSolid. With isDGSide, the
                    ' hole-wall modules are added through BoardModuleInfo's + operator.
                    Dim z_interExtraSolid As BoardModuleInfo = GetIntersectModule(curSolid, BottomNowFaces, myInterElement, colSlabInterModule, countItem)
                    If isDGSide Then
                        z_interExtraSolid += GetIntersectModule(curEle, HoleSideFaces, myInterElement, colSlabInterModule, countItem)
                    End If
                    ' A hole module below mbHoleCondition is dropped, and both values are on the
                    ' result scale; 0.3 against a threshold of 0.5 becomes 0.
                    If z_interExtraSolid.interHoleModule < mbHoleCondition Then
                        z_interExtraSolid.interHoleModule = 0
                    End If
                    ' The formula is reset here, so only text added from this point on appears in
                    ' this branch.
                    calcResult.formula = "[Slab底面积:" & CTDbl(areabottom)
                    calcResult.result = areabottom
                    If isZjs Then
                        calcResult.formula &= "+Slab面积:" & CTDbl(dblSideArea)
                        calcResult.result += dblSideArea
                    End If
                    If isDGSide Then
                        calcResult.formula &= "+孔洞壁面积:" & CTDbl(dblHoleSideArea)
                        calcResult.result += dblHoleSideArea
                    End If
                    ' The text and the subtraction below list the same 25 modules, including the
                    ' hole module, so change them together.
                    calcResult.formula &= "-柱:" & CTDbl(z_interExtraSolid.interYZZModule) & "-梁:" & CTDbl(z_interExtraSolid.interYZLModule) & "-钢模Ⅰ:" &
                               CTDbl(z_interExtraSolid.interYZQModule) & "-钢模Ⅱ:" & CTDbl(z_interExtraSolid.interYZNEQModule) & "-扇形圆柱:" &
                               CTDbl(z_interExtraSolid.interYZBModule) & "-烟筒:" & CTDbl(z_interExtraSolid.interYZYTBModule) & "-刚性:" &
                   CTDbl(z_interExtraSolid.interYZKTBModule) & "-钢筋:" & CTDbl(z_interExtraSolid.interYZLTModule) &
                   "-钢球:" & CTDbl(z_interExtraSolid.interZMModule) & "-砼:" & CTDbl(z_interExtraSolid.interPoleModule) &
                   "-木条:" & CTDbl(z_interExtraSolid.interMTJModule) & "-单梁:" & CTDbl(z_interExtraSolid.interDLJCModule) & "-钻洞:" & CTDbl(z_interExtraSolid.interZDModule) & _
                   "-接插:" & CTDbl(z_interExtraSolid.interJCLModule) & "-型钢:" & CTDbl(z_interExtraSolid.interTXJCModule) & "-水泵接口:" & CTDbl(z_interExtraSolid.interSBJCModule) & _
                   "-弧形洞:" & CTDbl(z_interExtraSolid.interHJDModule) & "-砖墙:" & CTDbl(z_interExtraSolid.interTWallModule) _
                               & "-主梁:" & CTDbl(z_interExtraSolid.interGirderModule) & "-加强筋:" & CTDbl(z_interExtraSolid.interJSJModule) & "-斜支撑:" & CTDbl(z_interExtraSolid.interDGModule) & "-零散砼:" & CTDbl(z_interExtraSolid.interLJYModule) & _
                               "-Slab打胶:" & CTDbl(z_interExtraSolid.interSlabEdgeModule) & "-板洞:" & CTDbl(z_interExtraSolid.interBoardModule) & "-扣除孔洞:" & CTDbl(z_interExtraSolid.interHoleModule)
                    calcResult.result -= (z_interExtraSolid.interYZZModule + z_interExtraSolid.interYZLModule + z_interExtraSolid.interYZQModule + z_interExtraSolid.interYZNEQModule +
                        z_interExtraSolid.interYZBModule + z_interExtraSolid.interYZYTBModule + z_interExtraSolid.interYZKTBModule + z_interExtraSolid.interYZLTModule + z_interExtraSolid.interZMModule + z_interExtraSolid.interPoleModule _
                        + z_interExtraSolid.interTXJCModule + z_interExtraSolid.interSBJCModule + z_interExtraSolid.interJCLModule + z_interExtraSolid.interZDModule + z_interExtraSolid.interMTJModule + z_interExtraSolid.interDLJCModule + z_interExtraSolid.interHJDModule +
                        z_interExtraSolid.interTWallModule + z_interExtraSolid.interGirderModule + z_interExtraSolid.interJSJModule + z_interExtraSolid.interDGModule +
                        z_interExtraSolid.interLJYModule + z_interExtraSolid.interSlabEdgeModule + z_interExtraSolid.interBoardModule + z_interExtraSolid.interHoleModule)
                Else
                    ' Without cutting, the full bottom faces are used, plus the side faces when
                    ' isZjs is set.
                    Dim sumFaces As New List(Of Face)
                    sumFaces.AddRange(listBottomFace)
                    If isZjs Then
                        sumFaces.AddRange(listSideFace)
                    End If

                    Dim z_interExtraSolid As BoardModuleInfo = GetIntersectModule(curSolid, sumFaces, myInterElement, colSlabInterModule, countItem)
                    If isDGSide Then
                        z_interExtraSolid += GetIntersectModule(curEle, listHoleSideFace, myInterElement, colSlabInterModule, countItem)
                    End If
                    If z_interExtraSolid.interHoleModule < mbHoleCondition Then
                        z_interExtraSolid.interHoleModule = 0
                    End If
                    ' A standard board scales the given area by xs and divides by 1,000,000; area
                    ' 8,000,000 with xs 1.5 gives 12. Otherwise bottomArea is used unscaled.
                    If isStander Then
                        If Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "[" & tempAreastr
                        Else
                            calcResult.formula = "[" & tempAreastr & "×" & CTDbl(xs)
                        End If
                        calcResult.result = area * xs / 1000 / 1000
                    Else
                        calcResult.formula = "[Slab底面积:" & CTDbl(bottomArea)
                        calcResult.result = bottomArea
                    End If


                    ' sideArea and holeSideArea are strings that VB converts to Double when they
                    ' are added, under the same conversion rule as the Slab areas.
                    If isZjs Then
                        calcResult.formula &= "+Slab面积:" & CTDbl(sideArea)
                        '加上板的旁边面积
                        calcResult.result += sideArea
                    End If
                    If isDGSide Then
                        calcResult.formula &= "+孔洞壁面积:" & CTDbl(holeSideArea)
                        '加上孔洞壁面积
                        calcResult.result += holeSideArea
                    End If
                    calcResult.formula &= "-柱:" & CTDbl(z_interExtraSolid.interYZZModule) & "-梁:" & CTDbl(z_interExtraSolid.interYZLModule) & "-钢模Ⅰ:" &
                              CTDbl(z_interExtraSolid.interYZQModule) & "-钢模Ⅱ:" & CTDbl(z_interExtraSolid.interYZNEQModule) & "-扇形圆柱:" &
                              CTDbl(z_interExtraSolid.interYZBModule) & "-烟筒:" & CTDbl(z_interExtraSolid.interYZYTBModule) & "-刚性:" &
                  CTDbl(z_interExtraSolid.interYZKTBModule) & "-钢筋:" & CTDbl(z_interExtraSolid.interYZLTModule) &
                  "-钢球:" & CTDbl(z_interExtraSolid.interZMModule) & "-砼:" & CTDbl(z_interExtraSolid.interPoleModule) &
                  "-木条:" & CTDbl(z_interExtraSolid.interMTJModule) & "-单梁:" & CTDbl(z_interExtraSolid.interDLJCModule) & "-钻洞:" & CTDbl(z_interExtraSolid.interZDModule) & _
                  "-接插:" & CTDbl(z_interExtraSolid.interJCLModule) & "-型钢:" & CTDbl(z_interExtraSolid.interTXJCModule) & "-水泵接口:" & CTDbl(z_interExtraSolid.interSBJCModule) & _
                  "-弧形洞:" & CTDbl(z_interExtraSolid.interHJDModule) & "-砖墙:" & CTDbl(z_interExtraSolid.interTWallModule) _
                               & "-主梁:" & CTDbl(z_interExtraSolid.interGirderModule) & "-加强筋:" & CTDbl(z_interExtraSolid.interJSJModule) & "-斜支撑:" & CTDbl(z_interExtraSolid.interDGModule) & "-零散砼:" & CTDbl(z_interExtraSolid.interLJYModule) & _
                               "-Slab打胶:" & CTDbl(z_interExtraSolid.interSlabEdgeModule) & "-板洞:" & CTDbl(z_interExtraSolid.interBoardModule) & "-扣除孔洞:" & CTDbl(z_interExtraSolid.interHoleModule)
                    ' Subtracts the same 25 modules shown in the text above, already on the result
                    ' scale.
                    calcResult.result -= (z_interExtraSolid.interYZZModule + z_interExtraSolid.interYZLModule + z_interExtraSolid.interYZQModule + z_interExtraSolid.interYZNEQModule +
                                z_interExtraSolid.interYZBModule + z_interExtraSolid.interYZYTBModule + z_interExtraSolid.interYZKTBModule + z_interExtraSolid.interYZLTModule + z_interExtraSolid.interZMModule + z_interExtraSolid.interPoleModule _
                                + z_interExtraSolid.interTXJCModule + z_interExtraSolid.interSBJCModule + z_interExtraSolid.interJCLModule + z_interExtraSolid.interZDModule + z_interExtraSolid.interMTJModule + z_interExtraSolid.interDLJCModule + z_interExtraSolid.interHJDModule +
                                z_interExtraSolid.interTWallModule + z_interExtraSolid.interGirderModule + z_interExtraSolid.interJSJModule + z_interExtraSolid.interDGModule +
                                z_interExtraSolid.interLJYModule + z_interExtraSolid.interSlabEdgeModule + z_interExtraSolid.interBoardModule + z_interExtraSolid.interHoleModule)
                End If
                ''如果有Slab
                If isSlabSide Then
                    ' Unlike the standard branch, this Slab section also prints and subtracts the
                    ' hole-type modules, 24 in all.
                    Dim bottomFace As New List(Of Face)
                    bottomFace.AddRange(listSlabBottomFace)
                    If isZjs Then
                        bottomFace.AddRange(listSlabSideFace)
                    End If

                    Dim myCrossSlabBoard As BoardModuleInfo = GetSlabIntersectModule(curEle, slabSolid, bottomFace, myInterElement, colSlabInterModule, countItem)
                    Dim slabAreaStr As String = "[Slab底面积:" & CTDbl(slabBottomArea)
                    '加上板的底面积
                    calcResult.result += slabBottomArea
                    If isZjs Then
                        slabAreaStr = slabAreaStr & "+Slab面积:" & CTDbl(slabSideArea)
                        '加上板的旁边面积
                        calcResult.result += slabSideArea
                    End If
                    slabAreaStr = slabAreaStr & "-柱:" & CTDbl(myCrossSlabBoard.interYZZModule) & "-梁:" & CTDbl(myCrossSlabBoard.interYZLModule) & "-钢模Ⅰ:" &
                        CTDbl(myCrossSlabBoard.interYZQModule) & "-钢模Ⅱ:" & CTDbl(myCrossSlabBoard.interYZNEQModule) & "-扇形圆柱:" &
                         CTDbl(myCrossSlabBoard.interYZBModule) & _
                       "-烟筒:" & CTDbl(myCrossSlabBoard.interYZYTBModule) & _
                   "-刚性:" & CTDbl(myCrossSlabBoard.interYZKTBModule) & "-钢筋:" & CTDbl(myCrossSlabBoard.interYZLTModule) & "-钢球:" & CTDbl(myCrossSlabBoard.interZMModule) & _
                    "-砼:" & CTDbl(myCrossSlabBoard.interPoleModule) & "-木条:" & CTDbl(myCrossSlabBoard.interMTJModule) & _
                     "-单梁:" & CTDbl(myCrossSlabBoard.interDLJCModule) & "-钻洞:" & CTDbl(myCrossSlabBoard.interZDModule) & "-接插:" & CTDbl(myCrossSlabBoard.interJCLModule) & "-型钢:" & CTDbl(myCrossSlabBoard.interTXJCModule) & "-水泵接口:" & CTDbl(myCrossSlabBoard.interSBJCModule) & _
                  "-弧形洞:" & CTDbl(myCrossSlabBoard.interHJDModule) & _
                  "-砖墙:" & CTDbl(myCrossSlabBoard.interTWallModule) & "-主梁:" & _
                 CTDbl(myCrossSlabBoard.interGirderModule) & "-加强筋:" & CTDbl(myCrossSlabBoard.interJSJModule) & "-斜支撑:" & CTDbl(myCrossSlabBoard.interDGModule) & "-零散砼:" &
                CTDbl(myCrossSlabBoard.interLJYModule) & "-板洞:" & CTDbl(myCrossSlabBoard.interBoardModule) & "-Slab打胶:" & CTDbl(myCrossSlabBoard.interSlabEdgeModule)
                    ' Keep this sum in step with the Slab text above, which lists the same 24
                    ' modules.
                    calcResult.result -= (myCrossSlabBoard.interYZZModule + myCrossSlabBoard.interYZLModule + myCrossSlabBoard.interYZQModule + myCrossSlabBoard.interYZNEQModule + myCrossSlabBoard.interYZBModule + myCrossSlabBoard.interYZYTBModule +
                         myCrossSlabBoard.interYZKTBModule + myCrossSlabBoard.interYZLTModule + myCrossSlabBoard.interZMModule +
                        myCrossSlabBoard.interPoleModule + myCrossSlabBoard.interMTJModule + myCrossSlabBoard.interZDModule + myCrossSlabBoard.interJCLModule + myCrossSlabBoard.interSBJCModule + myCrossSlabBoard.interTXJCModule + myCrossSlabBoard.interDLJCModule + myCrossSlabBoard.interHJDModule +
                        myCrossSlabBoard.interTWallModule + myCrossSlabBoard.interGirderModule + myCrossSlabBoard.interJSJModule + myCrossSlabBoard.interDGModule +
                        myCrossSlabBoard.interLJYModule + myCrossSlabBoard.interBoardModule + myCrossSlabBoard.interSlabEdgeModule)

                    calcResult.formula &= "+" & slabAreaStr & "]"
                End If
                '''切割
                If cgSplitMethod.mode = "切割" AndAlso ZJCCondition > 0 Then
                    ' Same split step as the standard branch. cgQty multiplies the board and Slab
                    ' totals together.
                    calcResult.formula = "[" & calcResult.formula & "]×" & cgQty
                    calcResult.result *= cgQty
                End If
            End If
            ' Runs after either branch but only inside the outer guard. It receives
            ' colSlabInterModule as the helpers left it, together with the bottom faces.
            Call GetDedectionsCheckContent(listBottomFace, colSlabInterModule, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            ' Records the side and hole-wall face checks, gated by the same isZjs and isDGSide
            ' flags that chose those faces.
            Call GetSideFaceCheckContent(isZjs, isDGSide, listSideFace, listHoleSideFace, calcResult)
        End If
    End Sub

#End Region

End Class
