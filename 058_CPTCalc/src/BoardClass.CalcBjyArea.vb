' Works out a board's area quantity and writes it into calcResult as formula text plus a numeric
' result. The rule codes in arrRule decide which neighbouring element collections of the class are
' gathered into a BoardInterElem and which deductions are switched on. When the board is standard,
' no filtered element intersects it and xs is about 1, the plan area in tempAreastr/area has each
' deduction area taken off. Otherwise the modules returned by GetIntersectModule are taken off the
' face areas. In both cases delPlywoodICol collects entries during the deductions and is then
' handed to the two self-check calls at the end.
Option Strict Off
Imports Autodesk.Revit.DB
Imports ProjectXmlAndImge
Imports CadLib.CADOperator
Imports CadLib
Imports ComponentLib
Imports ComponentLib.ComponentParam
Imports CPTCalc.BoardClass
Imports Graphics2dLib
Imports CptLib
Imports RevitGeometryLib.GeometryUtility
Imports ElevationLib.DraWingUtility
Imports GraphicsMathLib
Imports CommonLib.Common
Imports GraphicsMathLib.GraphicsMath
Imports ElevationLib.AnnotationQuestion
Imports Autodesk.Revit.DB.Architecture

Partial Public Class BoardClass
    Inherits BaseGraphy

    'Ply 楼板、板接命令厚度

    Public Sub CalcBjyArea(ByVal curSolid As Solid, ByVal holeSolid As Solid,
                           ByVal area As Double,
                           ByVal tempAreastr As String,
                           ByVal len As Double, ByVal isStander As Boolean,
                           ByVal xs As Double, ByVal IsMultiDraw As Boolean,
                           ByVal bottomArea As Double, ByVal listBottomFace As List(Of Face), ByVal sideArea As String, ByVal listSideFace As List(Of Face),
                           ByVal holeSideArea As String, ByVal listHoleSideFace As List(Of Face),
                           ByVal arrRule As ArrayList, ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection,
                           ByVal colDGParam As Collection, ByVal mbPoleCondition As Double, ByVal mbHoleCondition As Double,
                           ByRef calcResult As CalcResult, ByVal countItem As String)

        '获取当前工程量计算规则
        Dim interElem As New BoardInterElem()
        ' Set when any filtered intersecting-element search below returns a non-empty collection;
        ' once True, the cheaper plan-area path is skipped in favour of face intersection.
        Dim isIntersectFloor As Boolean = False

        ' These stay Nothing unless their rule code is present, so each later merge or deduction
        ' only sees the element groups that the rules enable.
        Dim colKP As Collection = Nothing
        Dim colqCQ As Collection = Nothing
        Dim colGCal As Collection = Nothing '柱基线
        Dim colNCal As Collection = Nothing
        Dim colPCal As Collection = Nothing
        Dim colKGirderCal As Collection = Nothing '卡口梁基线
        Dim colDGirderCal As Collection = Nothing
        Dim isCalPole As Boolean = False '是否计算柱
        ' Defaults to the hole-side parameters and is switched to the column parameters only when
        ' the column rule below is present.
        Dim calJsjParam As Collection = colJSJHoleParam
        Dim calDGParam As Collection = Nothing

        ' Passed to every deduction routine and then to GetDedectionsCheckContent, so the
        ' self-check sees what each deduction recorded.
        Dim delPlywoodICol As New Collection
        Dim isHolePofile As Boolean = False
        Dim isKSide As Boolean = False
        Dim isBSide As Boolean = False
        ' Gates the girder deduction: without any of the four girder rules the girder value is
        ' forced to zero after CalcGirderAndTWallArea.
        Dim IsCalBoardIntersectGirder As Boolean = False '是否扣减板接与梁相交面积
        ' An empty or missing rule list leaves every flag False and every collection Nothing, so
        ' only the base area is reported.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("7570") Then
                colKP = colKPole
            End If
            If arrRule.Contains("7582") Then
                colqCQ = colQPole
            End If
            ' Unlike colGCal further down, interElem.colInterPole is given both column collections
            ' whether or not their rule codes are present.
            AddTwoCollection(colKPole, colQPole, interElem.colInterPole)

            If arrRule.Contains("7636") Then
                ' Only the groups filtered here against curEle can set isIntersectFloor; groups
                ' that are assigned directly further down never do.
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not interElem.colInterZD Is Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If
            If arrRule.Contains("7518") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If
            If arrRule.Contains("7614") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If
            If arrRule.Contains("7480") OrElse arrRule.Contains("7504") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If

            If arrRule.Contains("10946") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If

            If arrRule.Contains("7532") OrElse arrRule.Contains("7556") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If
            If arrRule.Contains("10960") Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not interElem.colInterZM Is Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isIntersectFloor = True
                End If
            End If
            ' From here on, collections are taken over as they stand, without filtering against
            ' curEle.
            If arrRule.Contains("8316") Then
                interElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("4678") Then
                interElem.colInterBoard = colFloor
                interElem.colInterBoard1 = colCrossBoard1
                interElem.colInterBoard2 = colCrossBoard2
            End If
            ' Enables the hole deduction; without it interHoleArea is forced back to zero later
            ' even if it was computed.
            If arrRule.Contains("9834") Then
                isHolePofile = True
                interElem.holeSolid = holeSolid
            End If
            If arrRule.Contains("4660") Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("7592") Then
                colNCal = colLGirder
                IsCalBoardIntersectGirder = True
            End If
            If arrRule.Contains("10980") Then
                colPCal = colCGirder
                IsCalBoardIntersectGirder = True
            End If
            If arrRule.Contains("10990") Then
                colKGirderCal = colKGirder
                IsCalBoardIntersectGirder = True
            End If
            If arrRule.Contains("11002") Then
                colDGirderCal = colDGirder
                IsCalBoardIntersectGirder = True
            End If
            ' isKSide brings in hole side faces and the hole side-strip volume; isBSide brings in
            ' the board's side faces and the edge-area term.
            If arrRule.Contains("10160") Then
                isKSide = True
            End If

            If arrRule.Contains("10148") Then
                isBSide = True
            End If
            If arrRule.Contains("11426") Then
                interElem.colInterLJY = colLJY
            End If
            If arrRule.Contains("7602") Then
                isCalPole = True
                interElem.colInterJsj = colJSJ
                calJsjParam = colJSJParam
            End If
            If arrRule.Contains("7646") Then
                interElem.colInterDG = colDG
                calDGParam = colDGParam
            End If
            ' colGCal is the third argument here and then feeds GetPoleArea and GetBoardSideArea;
            ' both girder merges use interElem.colInterGirder as their third argument.
            AddTwoCollection(colKP, colqCQ, colGCal)
            AddTwoCollection(colNCal, colPCal, interElem.colInterGirder)
            AddTwoCollection(colKGirderCal, colDGirderCal, interElem.colInterGirder)
        End If

        ' The outer tolerance is 0.0001, but the formula branches below use 0.00001. So xs =
        ' 1.00005 enters this path yet gets the "顶面…)*xs" style of formula.
        If isStander AndAlso isIntersectFloor = False AndAlso Math.Abs(xs - 1.0) < 0.0001 Then
            Dim colBoardPole1 As Collection = Nothing
            Dim arrSolidPole As CadLib.GraphicsBlock() = Nothing
            Dim arrSolidPole1 As CadLib.GraphicsBlock() = Nothing
            ' mbPoleCondition is multiplied by 1,000,000 to match the square-millimetre scale of
            ' the areas here. arrSolidPole and colBoardPole1 start as Nothing and go on to
            ' CalcHJDArea1, GetBoardHoleArea and the girder step, so this call comes first.
            Dim interBoardPoleArea As Double = GetPoleArea(colGCal, CurGraphy, arrSolidPole, mbPoleCondition * 1000 * 1000, arrSolidPole1, colBoardPole1, delPlywoodICol)
            Dim interBoardHJDArea As Double = CalcHJDArea1(interElem.colInterHJD, CurGraphy, arrSolidPole, colBoardPole1, Nothing, delPlywoodICol)
            Dim interGrilsEdgeArea As String = ""
            Dim interGrilsEdgeArea1 As String = ""
            Dim interGrilsEdgeArea1d1 As Double = 0
            ' The side area is added to the result as a separate term after scaling by xs. Its
            ' formula text is kept only when the returned value exceeds 1.
            If isBSide Then
                Dim sideAreaStr As String = ""
                interGrilsEdgeArea1d1 = GetBoardSideArea(curEle, interElem.colInterGirder, xs, interElem.colInterBoard, colGCal, interElem.colInterTWall, interElem.colInterHJD, interElem.colInterSlabEdge, sideAreaStr, interGrilsEdgeArea1, delPlywoodICol, interElem.colInterYZZ)

                If interGrilsEdgeArea1d1 > 1 Then
                    interGrilsEdgeArea = "-腰线" & CTDbl(len / 1000) & "*" & CTDbl(boardPly / 1000) & "*" & sideAreaStr & ".item(" & CTDbl(xs) & ")"
                End If
            End If

            Dim tempHoleLenstr As String = ""
            Dim holeTotalIntLen As Double
            Dim interHoleArea As Double
            Dim interHoleVol As Double
            ' holeTotalIntLen times Ply gives a side-strip quantity. It is added back, not
            ' subtracted, in the final result when isKSide is set.
            If isHolePofile Then
                tempHoleLenstr = ""
                interHoleArea = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, colBoardPole1, tempHoleLenstr, holeTotalIntLen)
                interHoleVol = CTDbl(holeTotalIntLen * Ply)
            End If

            Dim interGirderVol As Double = 0
            Dim interTWallArea As Double = 0
            Dim interLJYArea As Double = 0
            Dim interSlabEdgeArea As Double = 0
            Dim interJsjArea As Double = 0
            Dim interDGArea As Double = 0
            Dim colTowBoard As Collection = Nothing
            ' Fills all six deduction values and colTowBoard in one call; every value starts at 0,
            ' so a category with no elements contributes nothing.
            CalcGirderAndTWallArea(interElem.colInterGirder, interElem.colInterTWall, interElem.colInterLJY,
                                   interElem.colInterSlabEdge, calJsjParam, calDGParam, IsCalBoardIntersectGirder, colBoardPole1, xs, colEndCrossGirder, interGirderVol, interTWallArea, interLJYArea,
                                   interSlabEdgeArea, interJsjArea, interDGArea, colTowBoard, delPlywoodICol)
            If Not IsCalBoardIntersectGirder OrElse interElem.colInterGirder.Count = 0 Then
                interGirderVol = 0
            End If

            Dim colDeduceBoard1 As Collection = Nothing
            ' Column overlaps and the boards from the girder step are combined so that
            ' GetBoardOverAreaByEntity is given them as colDeduceBoard1.
            AddTwoCollection(colBoardPole1, colTowBoard, colDeduceBoard1)

            ' When the column rule is off, the joint area is moved into the hole deduction rather
            ' than listed on its own. The next check runs afterwards, so without the hole rule
            ' that moved value is dropped too.
            If Not isCalPole Then
                interHoleArea += interJsjArea
                interJsjArea = 0
            End If
            If Not isHolePofile Then
                interHoleArea = 0
            End If
            ' Without the hole-side rule, the hole length text and the added-back strip volume are
            ' both cleared.
            If Not isKSide Then
                tempHoleLenstr = ""
                interHoleVol = 0
            End If
            Dim interBoardVol As Double = 0
            Dim interBoardArea As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, interElem.colInterBoard, colDeduceBoard1, False, 0, interBoardVol, delPlywoodICol)
            Dim isCalcTop As Boolean = False
            ' Non-floor hosts always report a top-face area instead of the deduction formula, and
            ' isCalcTop stops the block below from overwriting it.
            If Not TypeOf curEle Is Floor Then
                isCalcTop = True
                If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                    ' Ply is overwritten here with the roof thickness in metres, after the hole
                    ' volume above has already used its earlier value.
                    Ply = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                    Dim vol As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                    ' IIf evaluates vol / Ply even when Ply is 0. Double division then gives
                    ' Infinity or NaN rather than an exception, and IIf still returns 0.
                    Dim roofArea As Double = IIf(Ply = 0, 0, vol / Ply)
                    calcResult.formula = "顶面面积=" & CTDbl(roofArea)
                    calcResult.result = roofArea
                Else
                    ' Uses the whole surface area of the extracted solid, converted from square
                    ' feet to square metres.
                    Dim ExtraSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
                    Dim solidArea As Double = ExtraSolid.SurfaceArea * 0.3048 * 0.3048
                    calcResult.formula = "顶面面积=" & CTDbl(solidArea)
                    calcResult.result = solidArea
                End If
            End If
            ' A floor takes Revit's computed host area only when IsMultiDraw is set; otherwise it
            ' falls through to the deduction formula.
            If TypeOf curEle Is Floor Then
                Dim floorTopArea As Double
                If IsMultiDraw Then
                    floorTopArea = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                    calcResult.formula = "顶面面积=" & CTDbl(floorTopArea)
                    calcResult.result = floorTopArea
                    isCalcTop = True
                End If
            End If
            If Not isCalcTop Then
                ' The hole deduction is applied only above the threshold. For example,
                ' mbHoleCondition 0.3 gives 300,000 mm², so a 250,000 mm² hole is not listed or
                ' subtracted in this branch.
                If interHoleArea > mbHoleCondition * 1000 * 1000 Then
                    ' The two formula variants differ only in text: with xs = 1 the edge text from
                    ' interGrilsEdgeArea is appended, otherwise the xs factor and
                    ' interGrilsEdgeArea1 are.
                    If Math.Abs(xs - 1.0) < 0.00001 Then
                        calcResult.formula = "∣面积(" & tempAreastr & "-大于柱的洞口" & CTDbl(interHoleArea / 1000 / 1000) & "-腰线板接板缝" &
                        CTDbl(interBoardArea / 1000 / 1000) & "-与矩形柱相交" & CTDbl(interBoardPoleArea / 1000 / 1000) & "-与圈层窗台板相交" & CTDbl(interBoardHJDArea / 1000 / 1000) &
                        "-与柱中间接缝相交" & CTDbl(interJsjArea / 1000 / 1000) & "-与达工型相交" & CTDbl(interDGArea / 1000 / 1000) & "-与梁相交" & CTDbl(interGirderVol / 1000 / 1000) &
                        "-与女儿墙相交" & CTDbl(interTWallArea / 1000 / 1000) & "-与胡子线相交" & CTDbl(interLJYArea / 1000 / 1000) &
                        "-与相交板相交" & CTDbl(interSlabEdgeArea / 1000 / 1000) & interGrilsEdgeArea & tempHoleLenstr
                    Else
                        calcResult.formula = "∣面积(顶面" & tempAreastr & "-大于柱的洞口" & CTDbl(interHoleArea / 1000 / 1000) & "-腰线板接板缝" &
                        CTDbl(interBoardArea / 1000 / 1000) & "-与矩形柱相交" & CTDbl(interBoardPoleArea / 1000 / 1000) & "-与圈层窗台板相交" & CTDbl(interBoardHJDArea / 1000 / 1000) &
                        "-与柱中间接缝相交" & CTDbl(interJsjArea / 1000 / 1000) & "-与达工型相交" & CTDbl(interDGArea / 1000 / 1000) & "-与梁相交" & CTDbl(interGirderVol / 1000 / 1000) &
                        "-与女儿墙相交" & CTDbl(interTWallArea / 1000 / 1000) & "-与胡子线相交" & CTDbl(interLJYArea / 1000 / 1000) &
                        "-与相交板相交" & CTDbl(interSlabEdgeArea / 1000 / 1000) & tempHoleLenstr & ")*" & CTDbl(xs) & interGrilsEdgeArea1
                    End If
                    ' For example, area 12,000,000, hole 2,000,000, all other deductions 0, xs 1
                    ' and edge term 0 give (12,000,000 − 2,000,000) × 1 / 1,000,000 = 10.
                    calcResult.result = (area - interHoleArea - interBoardHJDArea - interBoardPoleArea - interGirderVol - interBoardArea - interTWallArea - interLJYArea - interJsjArea - interSlabEdgeArea - interDGArea + interHoleVol) * xs / 1000 / 1000 + interGrilsEdgeArea1d1 / 1000 / 1000
                Else
                    If Math.Abs(xs - 1.0) < 0.00001 Then
                        calcResult.formula = "∣面积(" & tempAreastr & "-腰线板接板缝" & CTDbl(interBoardArea / 1000 / 1000) & "-与矩形柱相交" & CTDbl(interBoardPoleArea / 1000 / 1000) &
                        "-与圈层窗台板相交" & CTDbl(interBoardHJDArea / 1000 / 1000) & "-与柱中间接缝相交" & CTDbl(interJsjArea / 1000 / 1000) & "-与达工型相交" & CTDbl(interDGArea / 1000 / 1000) &
                        "-与梁相交" & CTDbl(interGirderVol / 1000 / 1000) & "-与女儿墙相交" & CTDbl(interTWallArea / 1000 / 1000) & "-与胡子线相交" & CTDbl(interLJYArea / 1000 / 1000) &
                        "-与相交板相交" & CTDbl(interSlabEdgeArea / 1000 / 1000) & interGrilsEdgeArea & tempHoleLenstr
                    Else
                        calcResult.formula = "∣面积(顶面" & tempAreastr & "-腰线板接板缝" & CTDbl(interBoardArea / 1000 / 1000) & "-与矩形柱相交" & CTDbl(interBoardPoleArea / 1000 / 1000) &
                        "-与圈层窗台板相交" & CTDbl(interBoardHJDArea / 1000 / 1000) & "-与柱中间接缝相交" & CTDbl(interJsjArea / 1000 / 1000) & "-与达工型相交" & CTDbl(interDGArea / 1000 / 1000) &
                        "-与梁相交" & CTDbl(interGirderVol / 1000 / 1000) & "-与女儿墙相交" & CTDbl(interTWallArea / 1000 / 1000) & "-与胡子线相交" & CTDbl(interLJYArea / 1000 / 1000) &
                        "-与相交板相交" & CTDbl(interSlabEdgeArea / 1000 / 1000) & tempHoleLenstr & ")*" & CTDbl(xs) & interGrilsEdgeArea1
                    End If
                    ' Same as the hole case but without interHoleArea, so a hole under the
                    ' threshold stays inside the area.
                    calcResult.result = (area - interBoardPoleArea - interBoardHJDArea - interGirderVol - interBoardArea - interTWallArea - interLJYArea - interJsjArea - interSlabEdgeArea - interDGArea + interHoleVol) * xs / 1000 / 1000 + interGrilsEdgeArea1d1 / 1000 / 1000
                End If
            End If
        Else
            ' The bottom faces are always intersected; side faces are added only when the side
            ' rule is on.
            Dim listSideTotalFace As New List(Of Face)
            listSideTotalFace.AddRange(listBottomFace)
            If isBSide Then
                listSideTotalFace.AddRange(listSideFace)
            End If
            ' interElem carries whatever the rules selected, so disabled categories come back as
            ' zero modules.
            Dim interSolid As BoardModuleInfo = GetIntersectModule(curSolid, listSideTotalFace, interElem, delPlywoodICol, countItem)
            If isKSide Then
                ' The hole side faces are intersected against curEle itself and added into the
                ' same BoardModuleInfo with +=.
                interSolid += GetIntersectModule(curEle, listHoleSideFace, interElem, delPlywoodICol, countItem)
            End If
            ' Compared with mbHoleCondition directly, without the 1,000,000 factor used in the
            ' plan-area path.
            If interSolid.interHoleModule < mbHoleCondition Then
                interSolid.interHoleModule = 0
            End If
            If isStander Then
                If Math.Abs(xs - 1.0) < 0.00001 Then
                    calcResult.formula = "∣面积(" & tempAreastr
                Else
                    calcResult.formula = "∣面积(顶面" & tempAreastr & ")*" & CTDbl(xs)
                End If
                ' The standard case converts the plan area from square millimetres and scales it
                ' by xs.
                calcResult.result = area * xs / 1000 / 1000
            Else
                ' The non-standard case takes bottomArea as given, with no unit conversion.
                calcResult.formula = "∣面积(臂):" & CTDbl(bottomArea)
                calcResult.result = bottomArea
            End If

            If isBSide Then
                calcResult.formula &= ",截面面积:" & CTDbl(sideArea)
                ' sideArea and holeSideArea arrive as text and are converted with CDbl, so they
                ' must hold numeric text.
                calcResult.result += CDbl(sideArea)
            End If
            If isKSide Then
                calcResult.formula &= ",洞侧面面积:" & CTDbl(holeSideArea)
                calcResult.result += CDbl(holeSideArea)
            End If
            ' The formula lists each module in the same order as the subtraction below, so the
            ' text matches the result term by term.
            calcResult.formula &= "-与腰线相交" & CTDbl(interSolid.interZMModule) & "-与矩形柱相交" & CTDbl(interSolid.interPoleModule) & "-与女儿墙板相交" &
                CTDbl(interSolid.interMTJModule) & "-与地垄墙板相交" & CTDbl(interSolid.interDLJCModule) & "-与板墙压顶相交" & CTDbl(interSolid.interZDModule) & "-与基础相交" &
                CTDbl(interSolid.interJCLModule) & "-与条形散水板相交" & CTDbl(interSolid.interTXJCModule) & "-与圈层窗台板相交" &
                CTDbl(interSolid.interSBJCModule) & "-与分风口窗台板相交" & CTDbl(interSolid.interHJDModule) &
                "-与通墙相交" & CTDbl(interSolid.interTWallModule) & "-与梁相交" & CTDbl(interSolid.interGirderModule) & "-与柱中间接缝相交" & CTDbl(interSolid.interJSJModule) & "-与达工型相交" &
                CTDbl(interSolid.interDGModule) & "-与胡子线相交" & CTDbl(interSolid.interLJYModule) & "-与相交板相交" & CTDbl(interSolid.interSlabEdgeModule) & "-板接" & CTDbl(interSolid.interBoardModule) & "-相交碗柜" & CTDbl(interSolid.interHoleModule)
            ' Every module, including the thresholded hole module, is subtracted once from the
            ' base plus the side terms.
            calcResult.result -= (interSolid.interZMModule + interSolid.interPoleModule + interSolid.interTXJCModule + interSolid.interSBJCModule +
                interSolid.interJCLModule + interSolid.interZDModule + interSolid.interMTJModule + interSolid.interDLJCModule + interSolid.interHJDModule +
                interSolid.interTWallModule + interSolid.interGirderModule + interSolid.interJSJModule + interSolid.interDGModule + interSolid.interLJYModule + interSolid.interSlabEdgeModule + interSolid.interBoardModule + interSolid.interHoleModule)
        End If

        '复杂形体自检声明
        GetDedectionsCheckContent(listBottomFace, delPlywoodICol, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        '立面自检
        GetSideFaceCheckContent(isBSide, isKSide, listSideFace, listHoleSideFace, calcResult)
    End Sub

End Class
