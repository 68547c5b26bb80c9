' Computes a girder's formwork (mould) area and writes the formula text and the numeric result
' into a CptLib.CalcResult. It reads element state that the class holds: curEle, width, height,
' length and many element collections. It runs in three stages. First, each rule name found in
' arrRule picks which neighbour collections go into a GirderModuleInterElem and into local lists,
' and which flags are set. Second, when every size gate passes, either a simple
' perimeter-times-length result is handed to CalcGirderMould, or a series of helper calls builds
' up the deduction totals. Third, those totals are combined into a side-only or side-plus-bottom
' area in m², followed by two check-content calls.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports CPTCalc.MathClass
Imports CPTCalc.ElemTypeCalc
Imports CPTCalc.PlaneClass
Imports CPTCalc.GeneralClass
Imports CPTCalc.PubModule
Imports CPTCalc.JointClass
Imports CPTCalc.BeamColumnBoardClass
Imports CPTCalc.StairClass
Imports CPTCalc.ModuleClass
Imports CPTCalc.BuildClass
Imports CPTCalc.CmdCpt
Imports CPTCalc.RoomClass
Imports CPTCalc.WallClass
Imports CPTCalc.GirderClass
Imports CPTCalc.FrmClass
Imports CPTCalc.BoxClass
Imports CPTCalc.CreateFrmClass
Imports CPTCalc.DirectionClass

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Sizes are in millimetres: every area total is divided by 1000 twice to give m². girderSides
    ''' is read at indexes 0 and 1 whenever it is not Nothing, so it needs at least two entries.
    ''' calcResult is changed in place. countItem is only passed on to the mould and check helpers.
    ''' </summary>
    Private Sub CalcKjlArea(ByVal listSideFace As List(Of Face), ByVal bottom As Face, ByVal girderSides() As CadLib.GraphicsBlock, ByVal dtLines() As CadLib.GraphicsBlock, ByVal xs As Integer, ByVal isAnGirder As Boolean,
                            ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal thickestBoardPly As Double, ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal zcHeightCondition As Double, ByVal plyCondition As Double, ByVal crossCondition As Double, ByVal sizeCondition As Boolean)
        ' Gathers the neighbour collections chosen by the rules, so later helpers get them as a
        ' single argument.
        Dim interEle As New GirderModuleInterElem
        ' Set when any rule finds intersecting or slanted elements; together with isAnGirder =
        ' False it sends the girder down the simplified early-exit path.
        Dim bInterColumn As Boolean = False
        ' These inCol lists stay Nothing unless their rule is present, so later helpers must
        ' accept Nothing to mean "this rule is off".
        Dim inColYPParam As Collection = Nothing
        Dim inColPole As Collection = Nothing
        Dim inColGirder As Collection = Nothing
        Dim inColGirderParam As Collection = Nothing
        Dim inColFloor As Collection = Nothing
        Dim inColTWall As Collection = Nothing
        Dim inColHJD As Collection = Nothing
        Dim inColTYTGParam As Collection = Nothing
        Dim inColYXParam As Collection = Nothing
        Dim inColLJYParam As Collection = Nothing
        Dim inColLJY As Collection = Nothing
        Dim inColStairsLanding As Collection = Nothing
        ' Rule flags, each set only by its matching rule name, then passed to the mould and area
        ' helpers.
        Dim bxGCol As Boolean = False
        Dim bCalcintGir As Boolean = False
        Dim bSole As Boolean = False
        Dim bimian As Boolean = False
        Dim bZC As Boolean = False
        Dim bInterWall As Boolean = False
        Dim bInterFH As Boolean = False
        Dim bInterYTGG As Boolean = False
        ' Stays 0 unless the corner-line rule supplies thickestBoardPly, so the plyCondition gate
        ' passes whenever plyCondition is not negative.
        Dim thkBoard As Double = 0
        ' Filled by several helpers below with end cross girders, then read by the final deduction
        ' check.
        Dim colEndCrossGirder As New Collection
        Dim subLenCroBoardCrossGirderCurrent, subAreaCroBoardCrossGirderCurrent As Double
        Dim fAreaFaceSideFH As Double
        Dim fenHeng_area As Double
        Dim yuanZhu_area As Double
        Dim yaoBanZhu_area As Double
        Dim guanDunZhu_area As Double
        Dim totalFHArea_SubHujx As Double
        Dim lineArea As Double
        Dim totalHADJX_Length As Double
        ' These running totals start at the Double default of 0, so a branch that never assigns
        ' one subtracts nothing for it.
        Dim lenPalCroBoard As Double '梁底东西向交叉梁部分长度不进行扣减
        Dim areaPalCroBoard As Double '梁底东西向交叉梁部分面积不进行扣减
        Dim areaEndCroBoard As Double '梁底端头交叉梁部分面积不进行扣减
        Dim lenEndCrossGirder As Double
        Dim bimianArea, subModuleFront1 As Double
        Dim subFrontArea, subMiddleArea, subBackArea As Double
        Dim totalBoardArea As Double
        Dim addDtsArea As Double

        ' With no rules, interEle stays empty, every flag stays False, and the full deduction path
        ' runs without any neighbour data.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            ' A column rule gives the column set to both the local list and interEle. Any slanted
            ' FamilyInstance in it forces the early-exit path. For example, one slanted column
            ' among ten makes the count 1, so bInterColumn becomes True.
            If arrRule.Contains("立柱算量规则") Then
                inColPole = colKQZ
                interEle.colInterPole = colKQZ

                Dim intSlantedColAmount As Double = 0
                For Each ele As Element In colKQZ
                    If TypeOf ele Is FamilyInstance AndAlso CType(ele, FamilyInstance).IsSlantedColumn Then intSlantedColAmount += 1
                Next

                If intSlantedColAmount > 0 Then bInterColumn = True

            End If

            ' Unlike the column rule, this keeps only the colZM elements that
            ' FilterIntersectElement returns for curEle, and sets the flag only when that result
            ' is not empty.
            If arrRule.Contains("梁算量规则") Then
                interEle.colInterZM = FilterIntersectElement(curEle, colZM, True)

                If interEle.colInterZM IsNot Nothing AndAlso interEle.colInterZM.Count > 0 Then bInterColumn = True
            End If

            If arrRule.Contains("楼梯算量规则") Then

                interEle.colInterStairs = colStairs
                If interEle.colInterStairs IsNot Nothing AndAlso interEle.colInterStairs.Count > 0 Then bInterColumn = True

            End If

            ' Four wall-related rules all share colTwall but each sets a different flag. The flag,
            ' not the list, later tells the helpers which wall treatment to apply.
            If arrRule.Contains("钢筋土墙算量规则") Then
                inColTWall = colTwall
                interEle.colInterTWall = colTwall
                bxGCol = True
            End If

            If arrRule.Contains("与剪力墙相交则算量规则") OrElse arrRule.Contains("侧面与墙相交则算量规则") Then
                inColTWall = colTwall
                interEle.colInterTWall = colTwall
                bInterWall = True
            End If

            If arrRule.Contains("桥箱体与墙相交则算量规则") Then
                inColTWall = colTwall
                interEle.colInterTWall = colTwall
                bZC = True
            End If

            If arrRule.Contains("垂直于框架柱形心线的截面不相等时算量规则") Then
                inColTWall = colTwall
                interEle.colInterTWall = colTwall
                bInterFH = True
            End If

            ' inColGirder is set by three different rules. Only the two cross-girder rules also
            ' set the parallel-girder parameters and the cross-girder lists.
            If arrRule.Contains("立柱层高分段算量规则") Then
                inColGirder = colGirder
            End If

            ' The corner-line rule is the only way the board-thickness gate gets a non-zero value.
            If arrRule.Contains("护角线算量规则") Then
                inColFloor = colFloor
                interEle.colInterBoard = colFloor
                thkBoard = thickestBoardPly
            End If

            If arrRule.Contains("过梁算量规则") Then
                inColHJD = colHJD
                interEle.colInterHJD = colHJD
            End If

            If arrRule.Contains("边梁算量规则") Then
                inColTYTGParam = colTYTGParam
                interEle.colInterTYTG = colTYTG
            End If

            ' bimian makes the bottom face part of the result: the factor changes from 2*height to
            ' 2*height+width.
            If arrRule.Contains("与梁相交算量规则") Then
                bimian = True
            End If

            ' If this rule and the next are both present, bCalcintGir wins, because bSole is only
            ' tested when bCalcintGir is False.
            If arrRule.Contains("净长线内部框架梁不长于柱截面下边长时按柱截面边长计算算量规则") Then
                inColGirder = colGirder
                inColGirderParam = colParallelGirderParam
                interEle.colInterGirder1 = colCrossGirder1
                interEle.colInterGirder2 = colCrossGirder2
                bCalcintGir = True
            End If

            If arrRule.Contains("框架梁相交则按相交属性计算算量规则") Then
                inColGirder = colGirder
                inColGirderParam = colParallelGirderParam
                interEle.colInterGirder1 = colCrossGirder1
                interEle.colInterGirder2 = colCrossGirder2
                bSole = True
            End If

            If arrRule.Contains("框架梁与相邻柱子内侧相交则按相交后的梁算量规则") Then
                bInterYTGG = True
            End If

            If arrRule.Contains("防火板算量规则") Then
                inColStairsLanding = colStairsLanding
                interEle.colInterStairsLanding = colStairsLanding
            End If

            If arrRule.Contains("右线算量规则") Then
                inColYXParam = colYXParam
                interEle.colInterYX = colYX
            End If

            If arrRule.Contains("楞脚板算量规则") Then
                inColLJYParam = colLJYParam
                inColLJY = colLJY
                interEle.colInterLJY = colLJY
            End If

            If arrRule.Contains("腰平算量规则") Then
                inColYPParam = colYP
                interEle.colInterYP = colYP
            End If

            ' Each of these intersection rules filters its own collection against curEle and sends
            ' the girder to the early-exit path when any match is found.
            If arrRule.Contains("与木头桩相交则计算体积算量规则") Then
                interEle.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interEle.colInterMTJ IsNot Nothing AndAlso interEle.colInterMTJ.Count > 0 Then bInterColumn = True
            End If

            If arrRule.Contains("与灯槽连机构相交则体积减去交集部分算量规则") OrElse arrRule.Contains("与灯槽连机构相交则体积只算两灯槽连机构之间部分算量规则") Then
                interEle.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interEle.colInterDLJC IsNot Nothing AndAlso interEle.colInterDLJC.Count > 0 Then
                    bInterColumn = True
                End If
            End If

            If arrRule.Contains("与接驳件相交则体积减去交集部分算量规则") Then
                interEle.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interEle.colInterJSJ IsNot Nothing AndAlso interEle.colInterJSJ.Count > 0 Then
                    bInterColumn = True
                End If
            End If

            If arrRule.Contains("与加长连相交则体积减去交集部分算量规则") Then
                interEle.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interEle.colInterJCL IsNot Nothing AndAlso interEle.colInterJCL.Count > 0 Then
                    bInterColumn = True
                End If
            End If

            If arrRule.Contains("与铁箱接驳件相交则体积减去交集部分算量规则") OrElse arrRule.Contains("与铁箱接驳件相交则体积只算两铁箱件接驳件之间部分算量规则") Then
                interEle.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interEle.colInterTXJC IsNot Nothing AndAlso interEle.colInterTXJC.Count > 0 Then
                    bInterColumn = True
                End If
            End If

            If arrRule.Contains("与实木接驳件相交则体积减去交集部分算量规则") Then
                interEle.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interEle.colInterSBJC IsNot Nothing AndAlso interEle.colInterSBJC.Count > 0 Then
                    bInterColumn = True
                End If
            End If

            If arrRule.Contains("与硬质装饰则相交算量规则") Then
                interEle.colInterYZZ = colYZZ
            End If

            If arrRule.Contains("与硬质线条则相交算量规则") Then
                interEle.colInterYZL = colYZL
            End If

            ' Both this rule and the next write into the same colInterYZQ target, so both kinds of
            ' element reach the helpers through a single collection.
            If arrRule.Contains("与硬质成品墙裙则相交算量规则") Then
                CopyCollection(colYZQ, interEle.colInterYZQ)
            End If


            If arrRule.Contains("与硬质哑口踢脚线则相交算量规则") Then
                CopyCollection(colYZNEQ, interEle.colInterYZQ)
            End If

            If arrRule.Contains("与硬质ACP板则相交算量规则") Then
                interEle.colInterYZB = colYZB
            End If

            ' For these three ceiling rules, a non-empty collection alone sets bInterColumn, with
            ' no geometric filtering.
            If arrRule.Contains("与硬质异形天花板则相交算量规则") Then
                interEle.colInterYZYTB = colYZYTB
                If interEle.colInterYZYTB IsNot Nothing AndAlso interEle.colInterYZYTB.Count > 0 Then bInterColumn = True
            End If

            If arrRule.Contains("与硬质孔天花板则相交算量规则") Then
                interEle.colInterYZKTB = colYZKTB
                If interEle.colInterYZKTB IsNot Nothing AndAlso interEle.colInterYZKTB.Count > 0 Then bInterColumn = True
            End If

            If arrRule.Contains("与硬质哑口天花则相交算量规则") Then
                interEle.colInterYZLT = colYZLT
                If interEle.colInterYZLT IsNot Nothing AndAlso interEle.colInterYZLT.Count > 0 Then bInterColumn = True
            End If

        End If

        ' Resets the totals that CalcModulePoleWallArea fills by reference, so no earlier value
        ' leaks into this girder.
        yuanZhu_area = 0
        totalFHArea_SubHujx = 0
        fenHeng_area = 0
        guanDunZhu_area = 0
        yaoBanZhu_area = 0
        fAreaFaceSideFH = 0
        lineArea = 0

        ' This is the size gate: clear height, section area width*height, board thickness, and
        ' sizeCondition = False. If it fails, calcResult gets neither a formula nor a result here,
        ' and only the two check-content calls at the end run.
        If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso thkBoard <= plyCondition AndAlso sizeCondition = False Then
            ' Early path. A girder with rule-found intersections gets a plain area and skips all
            ' the deductions below.
            If bInterColumn AndAlso Not isAnGirder Then

                '计算梁侧面模块
                If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                    ' The remark is added on both paths whenever the by-height count option is on
                    ' and the clear height exceeds CGCondition.
                    calcResult.remark += "h垂直净高" & CTDbl(zcHeight) & "米是梁根数算法"
                End If
                If bimian Then
                    ' Example: width 200, height 500, length 6000 gives (1000+200)*6000/1e6 = 7.2
                    ' m². The formula text is built separately and shows width*height*length.
                    calcResult.formula =  CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                    calcResult.result = (height * 2 + width) * length / 1000 / 1000
                Else
                    calcResult.formula =  CTDbl(height / 1000) & "*" & CTDbl(length / 1000)
                    ' Example: height 500, length 6000 gives 2*500*6000/1e6 = 6.0 m², the two
                    ' sides only.
                    calcResult.result = height * 2 * length / 1000 / 1000
                End If

                '计算模数
                CalcGirderMould(interEle, bxGCol, bInterWall, bZC, bInterFH, bimian, bInterYTGG, countItem, calcResult)
                ' Returns before the final check-content calls, so this path never runs the
                ' deduction or side-face checks.
                Exit Sub
            End If

            '计算梁侧面模块
            If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                calcResult.remark += "h垂直净高" & CTDbl(zcHeight) & "米是梁根数算法"
            End If


            '护角线计算
            Dim colTempLen As Collection = Nothing
            Dim colTempl As Collection = Nothing
            Dim colTempr As Collection = Nothing
            Dim hjdLines As CadLib.GraphicsBlock() = Nothing
            Dim colTempIntersec As Collection = Nothing
            ' Gets the total corner-line length, which is later subtracted from length. It also
            ' returns the line blocks and a length list, and adds end cross girders to
            ' colEndCrossGirder.
            totalHADJX_Length = CalcHJDLen1(inColHJD, hjdLines, colTempLen, colTempIntersec, colEndCrossGirder)
            ' The left and right lists both start from the same corner-line list. Cross-girder
            ' entries are added to them later.
            AddParam(colTempl, colTempLen)
            AddParam(colTempr, colTempLen)

            ' Fills the column, wall, partition, line and similar deduction areas by reference.
            ' Those areas are subtracted after the perimeter product.
            CalcModulePoleWallArea(curEle, girderSides, bimian, False, bxGCol, bInterWall, bZC, bInterFH, interEle.colInterYZL, inColPole, inColTWall, False, CGCondition, zcDownHeight, hjdLines, totalFHArea_SubHujx, fAreaFaceSideFH, lineArea, colTempLen, colTempl, colTempr, colEndCrossGirder, fenHeng_area, interEle.colInterYZQ, yaoBanZhu_area, interEle.colInterYZB, guanDunZhu_area, yuanZhu_area, interEle.colInterYZZ)

            Dim inColCross1 As Collection = Nothing
            subLenCroBoardCrossGirderCurrent = 0
            subAreaCroBoardCrossGirderCurrent = 0
            Dim subAreaLeftRightEle As Double = 0
            Dim InColEndEle As New ElementArray
            Dim inColEndGirder As New ElementArray
            Dim colSideYzq As Collection = Nothing
            Dim subLenCroBoardCrossGirderSide As Double = 0

            ' Reset here because the cross-girder helpers below add into these by reference.
            areaPalCroBoard = 0
            lenPalCroBoard = 0

            Dim lenEndCroBoard As Double = 0 '梁底端头交叉梁部分长度不进行扣减
            areaEndCroBoard = 0
            Dim beerole As Boolean = False


            ' The cross-girder rule path. It gives the parallel cross-board area and length plus
            ' the end cross-board area, then adds the crossing girders to all three side lists.
            If bCalcintGir Then
                '2017版专用 '判断横向梁是否与梁相交
                GetCrossGirderLengthArea2017_New(curEle, girderSides, bimian, beerole, hjdLines, colTempl, colTempr, inColGirder, areaPalCroBoard, lenPalCroBoard, lenEndCroBoard, inColCross1, areaEndCroBoard, 0, colEndCrossGirder)

                AddParam(colTempLen, inColCross1)

                AddParam(colTempl, inColCross1)

                AddParam(colTempr, inColCross1)
            End If

            ' The intersect-attribute rule path. It gets the current cross-girder deductions, then
            ' SubEndPointGirder adjusts them for elements at the girder ends, before the crossing
            ' girders are added to the side lists.
            If Not bCalcintGir Then
                If bSole Then

                    GetCrossGirderLength(inColGirder, girderSides, bimian, colTempl, colTempr, hjdLines, subLenCroBoardCrossGirderCurrent, subAreaCroBoardCrossGirderCurrent, InColEndEle, inColEndGirder, inColCross1, subLenCroBoardCrossGirderSide, lenEndCrossGirder, colSideYzq, colEndCrossGirder)

                    SubEndPointGirder(curEle, hjdLines, InColEndEle, inColEndGirder, subAreaCroBoardCrossGirderCurrent, subLenCroBoardCrossGirderCurrent, subAreaLeftRightEle, inColCross1, colSideYzq, colEndCrossGirder)

                    AddParam(colTempLen, inColCross1)

                    AddParam(colTempl, inColCross1)

                    AddParam(colTempr, inColCross1)

                End If

            End If

            '计算梁侧面
            Dim lenCroBoard As Double = 0
            ' Side 0 is measured against the left list and side 1 against the right list. Both
            ' calls add to subModuleFront1 and share the same lenCroBoard and area totals.
            If Not girderSides Is Nothing Then
                subModuleFront1 = subModuleFront1 + GetGirderSideSubModule(curEle, girderSides(0), xs, inColFloor, inColStairsLanding, colParallelGirder, inColGirderParam, colTempl, inColTYTGParam, inColYXParam, inColLJYParam, inColYPParam, False, lenCroBoard, subFrontArea, subMiddleArea, subBackArea, totalBoardArea, addDtsArea, colEndCrossGirder)

                subModuleFront1 = subModuleFront1 + GetGirderSideSubModule(curEle, girderSides(1), xs, inColFloor, inColStairsLanding, colParallelGirder, inColGirderParam, colTempr, inColTYTGParam, inColYXParam, inColLJYParam, inColYPParam, False, lenCroBoard, subFrontArea, subMiddleArea, subBackArea, totalBoardArea, addDtsArea, colEndCrossGirder)
            End If

            ' The bottom-face board deduction is only needed when the bottom is part of the
            ' result. It is passed the same parameter list twice.
            If bimian Then
                totalBoardArea = totalBoardArea + GetGirderBottomSubArea(inColLJY, colTempLen, inColFloor, inColGirderParam, inColGirderParam, lenCroBoard, subModuleFront1, colEndCrossGirder)
            End If

            ' lenCroBoard goes into both totals because the final formula uses lenPalCroBoard on
            ' the cross-girder rule path and lenEndCrossGirder on the other path, so it is
            ' deducted once whichever path runs.
            lenPalCroBoard += lenCroBoard
            lenEndCrossGirder += lenCroBoard

            '柱子与梁相接
            If bInterYTGG Then
                ' bimianArea only gets a non-zero value in this block. The final formulas add it
                ' instead of subtracting it.
                bimianArea = 0
                Dim dEncroachment As Double = 0
                Dim dBottomArea As Double = 0
                Dim colCut As Collection = Nothing
                Dim faceBottom As Face = Nothing
                Dim dblVerAreaPiLie As Double = 0
                Dim dblHorAreaPiLie As Double = 0
                Dim listFaceSideFH As New List(Of Face)
                Dim colFaceFH As New Collection
                ' Gets the cut pieces and the bottom face of the girder against listSideFace.
                ' These are only used by the next call.
                GetPolygonGirderMBLength(m_app, curEle, dEncroachment, 0, dBottomArea, colCut, faceBottom, dblVerAreaPiLie, dblHorAreaPiLie, listSideFace, listFaceSideFH)

                ' Computes the extra mould area where the girder meets the inner sides of
                ' neighbouring columns. The result goes into bimianArea.
                GetPolygonGirderIntersectMouldArea2(curEle, bxGCol, bInterWall, bZC, bInterFH, bInterYTGG, colCut, interEle, bimian, faceBottom, bimianArea, colEndCrossGirder, countItem, False)
            End If
        End If

        '计算预定义模块
        If bimian Then

            ' On the bottom-included path, the cross-girder rule variant still requires isAnGirder
            ' = False. The side-only cross-girder variant below does not check it.
            If bCalcintGir Then

                If isAnGirder = False Then

                    ' This repeats the earlier size gate, so a girder that failed it leaves
                    ' calcResult unchanged here too.
                    If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition And thkBoard <= plyCondition AndAlso sizeCondition = False Then
                        calcResult.formula =  CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "-" & CTDbl(totalHADJX_Length / 1000) & "-" & CTDbl(areaPalCroBoard / 1000) & "-" & CTDbl(lenPalCroBoard / 1000 / 1000) & "-" & CTDbl(yuanZhu_area / 1000 / 1000) & "-" & CTDbl(totalFHArea_SubHujx / 1000 / 1000) & "-" & CTDbl(fenHeng_area / 1000 / 1000) & "-" & CTDbl(guanDunZhu_area / 1000 / 1000) & "-" & CTDbl(yaoBanZhu_area / 1000 / 1000) & "-" & CTDbl(fAreaFaceSideFH / 1000 / 1000) & "-" & CTDbl(lineArea / 1000 / 1000) & "-" & CTDbl(subModuleFront1 / 1000 / 1000) & "-" & CTDbl(subFrontArea / 1000 / 1000) & "-" & CTDbl(subMiddleArea / 1000 / 1000) & "-" & CTDbl(totalBoardArea / 1000 / 1000) & "-" & CTDbl(subBackArea / 1000 / 1000) & "-" & CTDbl(addDtsArea / 1000 / 1000) & "+" & CTDbl(areaEndCroBoard / 1000 / 1000) & "+" & CTDbl(bimianArea / 1000 / 1000)
                        ' The perimeter (2h+w) multiplies length after the parallel cross-board
                        ' and corner-line values are subtracted. Then areaEndCroBoard and
                        ' bimianArea are added and every other total is subtracted. Example: h
                        ' 500, w 200, length 6000, areaPalCroBoard 400, all else 0 gives
                        ' 1200*5600/1e6 = 6.72 m².
                        calcResult.result = ((2.0 * height + width) * (length - areaPalCroBoard - totalHADJX_Length) + areaEndCroBoard + bimianArea - yuanZhu_area - totalFHArea_SubHujx - fenHeng_area - guanDunZhu_area - yaoBanZhu_area - lenPalCroBoard - fAreaFaceSideFH - lineArea - subModuleFront1 - subFrontArea - subMiddleArea - totalBoardArea - subBackArea - addDtsArea) / 1000 / 1000
                    End If

                End If

            ElseIf isAnGirder = False Then
                ' For the intersect-attribute or no-cross-rule variant, the current cross-board
                ' length and area are taken off length in place of the parallel values.
                If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition And thkBoard <= plyCondition AndAlso sizeCondition = False Then
                    calcResult.formula =  CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "-" & CTDbl(subLenCroBoardCrossGirderCurrent / 1000) & "-" & CTDbl(subAreaCroBoardCrossGirderCurrent / 1000) & "-" & CTDbl(totalHADJX_Length / 1000) & "-" & CTDbl(yuanZhu_area / 1000 / 1000) & "-" & CTDbl(totalFHArea_SubHujx / 1000 / 1000) & "-" & CTDbl(fenHeng_area / 1000 / 1000) & "-" & CTDbl(guanDunZhu_area / 1000 / 1000) & "-" & CTDbl(yaoBanZhu_area / 1000 / 1000) & "-" & CTDbl(fAreaFaceSideFH / 1000 / 1000) & "-" & CTDbl(lineArea / 1000 / 1000) & "-" & CTDbl(lenEndCrossGirder / 1000 / 1000) & "-" & CTDbl(subModuleFront1 / 1000 / 1000) & "-" & CTDbl(subFrontArea / 1000 / 1000) & "-" & CTDbl(subMiddleArea / 1000 / 1000) & "-" & CTDbl(totalBoardArea / 1000 / 1000) & "-" & CTDbl(subBackArea / 1000 / 1000) & "-" & CTDbl(addDtsArea / 1000 / 1000) & "+" & CTDbl(bimianArea / 1000 / 1000)
                    ' Example: h 500, w 200, length 6000, subLenCroBoardCrossGirderCurrent 300,
                    ' lenEndCrossGirder 60000 mm², all else 0 gives (1200*5700 − 60000)/1e6 = 6.78
                    ' m².
                    calcResult.result = ((2.0 * height + width) * (length - subLenCroBoardCrossGirderCurrent - subAreaCroBoardCrossGirderCurrent - totalHADJX_Length) + bimianArea - yuanZhu_area - totalFHArea_SubHujx - fenHeng_area - guanDunZhu_area - yaoBanZhu_area - fAreaFaceSideFH - lineArea - lenEndCrossGirder - subModuleFront1 - subFrontArea - subMiddleArea - totalBoardArea - subBackArea - addDtsArea) / 1000 / 1000
                End If


            End If


        Else
            ' For the side-only variants, the perimeter factor drops the width and becomes
            ' 2*height.
            If bCalcintGir Then
                If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition And thkBoard <= plyCondition AndAlso sizeCondition = False Then
                    calcResult.formula =  CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "-" & CTDbl(totalHADJX_Length / 1000) & "-" & CTDbl(areaPalCroBoard / 1000) & "+" & CTDbl(bimianArea / 1000 / 1000) & "-" & CTDbl(yuanZhu_area / 1000 / 1000) & "-" & CTDbl(totalFHArea_SubHujx / 1000 / 1000) & "-" & CTDbl(fenHeng_area / 1000 / 1000) & "-" & CTDbl(guanDunZhu_area / 1000 / 1000) & "-" & CTDbl(yaoBanZhu_area / 1000 / 1000) & "-" & CTDbl(fAreaFaceSideFH / 1000 / 1000) & "-" & CTDbl(lineArea / 1000 / 1000) & "-" & CTDbl(lenPalCroBoard / 1000 / 1000) & "-" & CTDbl(subModuleFront1 / 1000 / 1000) & "-" & CTDbl(subFrontArea / 1000 / 1000) & "-" & CTDbl(subMiddleArea / 1000 / 1000) & "-" & CTDbl(totalBoardArea / 1000 / 1000) & "-" & CTDbl(subBackArea / 1000 / 1000) & "-" & CTDbl(addDtsArea / 1000 / 1000)
                    ' Example: h 500, length 6000, areaPalCroBoard 400, all else 0 gives
                    ' 2*500*5600/1e6 = 5.6 m².
                    calcResult.result = (2.0 * height * (length - areaPalCroBoard - totalHADJX_Length) + bimianArea - yuanZhu_area - totalFHArea_SubHujx - fenHeng_area - guanDunZhu_area - yaoBanZhu_area - lenPalCroBoard - fAreaFaceSideFH - lineArea - subModuleFront1 - subFrontArea - subMiddleArea - totalBoardArea - subBackArea - addDtsArea) / 1000 / 1000
                End If

            ElseIf isAnGirder = False Then
                ' This variant applies isAnGirder = False to the side-only, non-cross-girder-rule
                ' path.
                If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition And thkBoard <= plyCondition AndAlso sizeCondition = False Then
                    calcResult.formula =  CTDbl(height / 1000) & "*" & CTDbl(length / 1000) & "-" & CTDbl(totalHADJX_Length / 1000) & "-" & CTDbl(subLenCroBoardCrossGirderCurrent / 1000) & "-" & CTDbl(subAreaCroBoardCrossGirderCurrent / 1000) & "-" & CTDbl(yuanZhu_area / 1000 / 1000) & "-" & CTDbl(totalFHArea_SubHujx / 1000 / 1000) & "-" & CTDbl(fenHeng_area / 1000 / 1000) & "-" & CTDbl(guanDunZhu_area / 1000 / 1000) & "-" & CTDbl(yaoBanZhu_area / 1000 / 1000) & "-" & CTDbl(fAreaFaceSideFH / 1000 / 1000) & "-" & CTDbl(lineArea / 1000 / 1000) & "-" & CTDbl(lenEndCrossGirder / 1000 / 1000) & "-" & CTDbl(subModuleFront1 / 1000 / 1000) & "-" & CTDbl(subFrontArea / 1000 / 1000) & "-" & CTDbl(subMiddleArea / 1000 / 1000) & "-" & CTDbl(totalBoardArea / 1000 / 1000) & "-" & CTDbl(subBackArea / 1000 / 1000) & "-" & CTDbl(addDtsArea / 1000 / 1000) & "+" & CTDbl(bimianArea / 1000 / 1000)
                    ' Same deductions as the bottom-included counterpart, except the perimeter is
                    ' 2*height.
                    calcResult.result = (2.0 * height * (length - subLenCroBoardCrossGirderCurrent - subAreaCroBoardCrossGirderCurrent - totalHADJX_Length) + bimianArea - yuanZhu_area - totalFHArea_SubHujx - fenHeng_area - guanDunZhu_area - yaoBanZhu_area - fAreaFaceSideFH - lineArea - lenEndCrossGirder - subModuleFront1 - subFrontArea - subMiddleArea - totalBoardArea - subBackArea - addDtsArea) / 1000 / 1000
                End If

            End If

        End If
        '侧底模效果
        GetDedectionsCheckContent(listSideFace, colEndCrossGirder, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' Records the side-face check. It is passed whether the bottom was included and whether
        ' the column-junction rule was active.
        GetSideFaceCheckContent(bimian, bInterYTGG, bottom, calcResult)
    End Sub

End Class
