' Works out one wall's area quantity and writes its formula text, numeric result, remark and
' characteristic into a CalcResult. Rule names in arrRule decide which neighbouring element
' collections and flags take part; these are gathered into a TWallInterElem, and each of the two
' side outlines then gets two GetWallModuleGirderBoardAreaByEntity passes that add up deduction
' values. A result is produced only when the storey height exceeds the height condition, through
' one of three paths: clipped face areas for non-rectangular walls, side length times height for
' rectangular walls with no flagged items, or length plus face count for rectangular walls with
' flagged items. One deduction collection runs through every step and is checked at the end.
Imports Autodesk.Revit.DB

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' calcResult is written only inside the branch where zcHeight exceeds CGCondition, so on any
    ''' other call it keeps the values it came in with. Lengths and heights are handled in
    ''' millimetres and the sub values in square millimetres. This follows from the formulas, which
    ''' divide lengths by 1000 and sub values by 1000 twice, and from the plane height being divided
    ''' by 304.8 to turn millimetres into Revit feet.
    ''' </summary>
    Private Sub CalcWallCGModule(ByVal elem As Element, ByVal colFace As List(Of Face), ByVal colDtFace As List(Of Face), ByVal curSolid As Solid, ByVal wallSideObjs As Collection, ByVal CGCondition As Double, ByVal mbHoleCondition As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal CGAreamode As String, ByVal colTWall1 As Collection, ByVal colTWall2 As Collection, ByVal colGirder1 As Collection, ByVal colGirder2 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal calcItem As String, ByRef calcResult As CptLib.CalcResult, ByVal characteristic As String)

        ' This collection gathers deduction records from every side pass, from the door and window
        ' call and from the intersection calls, and finally goes to GetDedectionsCheckContent.
        Dim colDeductions = New Collection
        Dim bIsCalcArea As Boolean = False
        Dim condition100 As Double = 0
        ' The "展开面积" mode is the only one that sets bIsCalcArea and copies CGCondition into
        ' condition100. In every other mode condition100 stays 0, so the height factor (heightPara
        ' - condition100) is the full height. Example: heightPara 3000 and CGCondition 1000 in
        ' this mode give a factor of 2000.
        If CGAreamode = "展开面积" Then
            bIsCalcArea = True
            condition100 = CGCondition
        End If
        ' Holds, one collection per category, the neighbouring elements whose overlap with this
        ' wall is subtracted. The rule checks below fill it, and it is read by the side passes and
        ' by GetTQIntersectArea.
        Dim curInterElements As TWallInterElem = New TWallInterElem()
        ' Set to True by any rule further down whose filtered or copied collection ends up
        ' non-empty. For a rectangular wall it picks the face-based branch instead of the plain
        ' length-times-height one.
        Dim bCalcStairs As Boolean = False
        Dim bCalcDt As Boolean = False
        Dim colKPole As Collection = Nothing, colQPole As Collection = Nothing, colPole As Collection = Nothing, colGPole As Collection = Nothing
        Dim colTwall As Collection = Nothing, colGirder As Collection = Nothing, colGirderB As Collection = Nothing
        Dim bCalcDtGirder As Boolean = False
        Dim bCalcWallZG As Boolean = False
        Dim bCalcTop As Boolean = False
        Dim bCalcDtFace As Boolean = False
        Dim bCalcDtYZKTB As Boolean = False
        Dim colFloor As Collection = Nothing, colFloorB As Collection = Nothing
        Dim colMC As Collection = Nothing, colHole As Collection = Nothing
        Dim bCalcMCDSide As Boolean = False
        Dim SubValue33 As Double = 0
        Dim SubValue37 As Double = 0
        Dim colYX As Collection = Nothing, colLJY As Collection = Nothing
        ' Gross height of the wall, built from members of the class. condition100 is subtracted
        ' from it later when the formula is assembled.
        Dim heightPara = upheight - zcDownHeight

        ' If arrRule is null or empty, every collection here stays Nothing and every flag stays
        ' False, so no category deduction applies.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains("K形柱") Then
                colKPole = Me.colKPole
            End If

            If arrRule.Contains("Q形柱") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("构造柱") Then
                colGPole = Me.colGPole
            End If


            ' The second call reads colPole, so this call has to run before it. Together they fold
            ' the K, Q and constructional column sets into colInterPole.
            AddTwoCollection(colKPole, colQPole, colPole)

            AddTwoCollection(colPole, colGPole, curInterElements.colInterPole)
            If arrRule.Contains("砼后浇带") Then
                curInterElements.colInterHJD = Me.colHJD
            End If

            If arrRule.Contains("Y形砖垛") Then
                colTwall = Me.colTwall
                curInterElements.colInterTWall1 = colTWall1
                curInterElements.colInterTWall2 = colTWall2
            End If
            ' This rule and the two below all assign the same girder collections and differ only
            ' in the flag they set. When more than one of them is listed, each of their flags ends
            ' up True.
            If arrRule.Contains("圈梁") Then
                curInterElements.colInterGirder = Me.colGirder
                curInterElements.listInterRFQGirder = Me.colRFQGirder
                colGirder = colGirder1
                colGirderB = colGirder2
                bCalcDtGirder = True
            End If
            If arrRule.Contains("连梁") OrElse arrRule.Contains("") Then
                curInterElements.colInterGirder = Me.colGirder
                curInterElements.listInterRFQGirder = Me.colRFQGirder
                colGirder = colGirder1
                colGirderB = colGirder2
                bCalcWallZG = True
            End If
            If arrRule.Contains("基础梁") Then
                curInterElements.colInterGirder = Me.colGirder
                curInterElements.listInterRFQGirder = Me.colRFQGirder
                colGirder = colGirder1
                colGirderB = colGirder2
                bCalcTop = True
            End If


            ' The first floor set goes to the second side pass and to GetWallDTGirderAreaByEntity,
            ' and the second one only to the rectangular-wall intersection call.
            If arrRule.Contains("板") Then
                curInterElements.colInterBoard = Me.colFloor
                colFloor = colFloor1
                colFloorB = colFloor2
            End If

            ' The "洞口" rule turns on both this set and the hole set below, so one rule name brings
            ' in doors, windows and holes together.
            If arrRule.Contains("墙ορ") OrElse arrRule.Contains("洞口") Then
                colMC = Me.colMC
            End If
            If arrRule.Contains("门窗洞") OrElse arrRule.Contains("洞口") Then
                colHole = Me.colHole
            End If

            ' This rule sets both face flags, while the rule after it sets only the YZKTB flag.
            ' The YZKTB flag controls whether GetWallDTGirderAreaByEntity runs and whether
            ' SubValue56 and phubz are kept.
            If arrRule.Contains("装饰线条抹灰面") Then
                bCalcDtFace = True
                bCalcDtYZKTB = True
            End If

            If arrRule.Contains("独立柱起止高度") Then
                bCalcDtYZKTB = True
            End If

            ' bCalcDt controls CalcDTLen, the colDtFace area term and whether lenMcd counts at
            ' all.
            If arrRule.Contains("外形尺寸体积") Then
                bCalcDt = True
            End If

            If arrRule.Contains("") Then
                bCalcMCDSide = True
            End If
            ' This has to come after both the colMC and colHole checks, because it combines
            ' whatever they selected into the single door, window and hole set that every later
            ' step uses.
            AddTwoCollection(colMC, colHole, curInterElements.colInterMCD)

            ' The element set goes into curInterElements, and the parameter set is passed only to
            ' the second side pass of each outline.
            If arrRule.Contains("门()") Then
                curInterElements.colInterYX = Me.colYX
                colYX = colYXParam
            End If
            If arrRule.Contains("连接洞") Then
                curInterElements.colInterLJY = Me.colLJY
                colLJY = colLJYParam
            End If
            If arrRule.Contains("楼梯板段") Then
                curInterElements.colInterStairsLanding = Me.colStairsLanding
            End If
            ' Only the stair elements that FilterIntersectElement reports as crossing curEle are
            ' kept. A non-empty result moves a rectangular wall onto the face-based path.
            If arrRule.Contains("楼梯斜板") Then
                curInterElements.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If Not curInterElements.colInterStairs Is Nothing AndAlso curInterElements.colInterStairs.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

            If arrRule.Contains("装饰线条延长米") Then
                curInterElements.colInterYZZ = Me.colYZZ
            End If
            If arrRule.Contains("装饰线条长度") Then
                curInterElements.colInterYZL = Me.colYZL
            End If

            ' This rule and the next one both copy into colInterYZQ, so with both listed that set
            ' receives elements from colYZQ and from colYZNEQ.
            If arrRule.Contains("腰线块面积") Then
                CopyCollection(colYZQ, curInterElements.colInterYZQ)
            End If

            If arrRule.Contains("腰线块数量") Then
                CopyCollection(colYZNEQ, curInterElements.colInterYZQ)
            End If

            If arrRule.Contains("装饰线条宽度") Then
                curInterElements.colInterYZB = Me.colYZB
            End If

            ' Like the other rules that set bCalcStairs, this one counts only when the copied
            ' collection is non-null and holds at least one element.
            If arrRule.Contains("装饰线条弯头板面积") Then
                curInterElements.colInterYZYTB = colYZYTB
                If Not curInterElements.colInterYZYTB Is Nothing AndAlso curInterElements.colInterYZYTB.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

            If arrRule.Contains("装饰线条宽度×起止高度") Then
                curInterElements.colInterYZKTB = Me.colYZKTB
                If Not curInterElements.colInterYZKTB Is Nothing AndAlso curInterElements.colInterYZKTB.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

            ' Round and square cut-outs, joints, embedded bars, sleeves, wooden blocks and bolt
            ' groups below all follow the same pattern: intersect with curEle, store the result,
            ' and flag bCalcStairs if anything was found.
            If arrRule.Contains("套割圆洞") Then
                curInterElements.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not curInterElements.colInterZD Is Nothing AndAlso curInterElements.colInterZD.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("套割方洞") Then
                curInterElements.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not curInterElements.colInterZM Is Nothing AndAlso curInterElements.colInterZM.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("构件接洒变形缝") Then
                curInterElements.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not curInterElements.colInterJSJ Is Nothing AndAlso curInterElements.colInterJSJ.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

            If arrRule.Contains("构件接插筋") Then
                curInterElements.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not curInterElements.colInterJCL Is Nothing AndAlso curInterElements.colInterJCL.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("金属防水套接管") Then
                curInterElements.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not curInterElements.colInterSBJC Is Nothing AndAlso curInterElements.colInterSBJC.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("木砖、木楔") Then
                curInterElements.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)

                If Not curInterElements.colInterMTJ Is Nothing AndAlso curInterElements.colInterMTJ.Count > 0 Then

                    bCalcStairs = True
                End If
            End If
            ' The shared "地脚螺栓" rule turns on both this bolt set and the one in the next check.
            If arrRule.Contains("带预埋地脚螺栓") OrElse arrRule.Contains("地脚螺栓") Then
                curInterElements.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)

                If Not curInterElements.colInterDLJC Is Nothing AndAlso curInterElements.colInterDLJC.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("带预埋螺栓") OrElse arrRule.Contains("地脚螺栓") Then
                curInterElements.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)

                If Not curInterElements.colInterTXJC Is Nothing AndAlso curInterElements.colInterTXJC.Count > 0 Then
                    bCalcStairs = True
                End If
            End If
            If arrRule.Contains("窒内门窗套线长度") Then
                curInterElements.colInterYZLT = Me.colYZLT
                If Not curInterElements.colInterYZLT Is Nothing AndAlso curInterElements.colInterYZLT.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

            If arrRule.Contains("轻质隔墙拉毛") Then

                curInterElements.colInterLB = Me.colLB
                If Not curInterElements.colInterLB Is Nothing AndAlso curInterElements.colInterLB.Count > 0 Then
                    bCalcStairs = True
                End If
            End If

        End If

        Dim bCalcStairsLanding As Boolean = False
        ' These accumulators are passed into the side passes and the later helper calls, which add
        ' deduction amounts to them. Each is divided by 1000 twice when subtracted, so they are
        ' held in square millimetres.
        Dim SubValue1 As Double = 0
        Dim SubValue2 As Double
        Dim SubValue3 As Double = 0
        Dim SubValue4 As Double = 0
        Dim SubValue5 As Double = 0
        Dim SubValue6 As Double
        Dim sHeigh As String = ""
        Dim SubValue7 As Double = 0
        Dim SubValue8 As Double = 0
        Dim SubValue9 As Double = 0
        Dim SubValue10 As Double = 0
        Dim SubValue11 As Double = 0
        Dim SubValue12 As Double = 0
        Dim SubValue13 As Double = 0
        Dim SubValue14 As Double = 0

        ' Shared by the two passes over one side outline, and reset to Nothing before the second
        ' outline so that side data from the first side does not carry over.
        Dim listTQSide As Collection = Nothing

        Dim SubValue15 As Double = 0
        Dim SubValue16 As Double = 0
        Dim SubValue17 As Double = 0
        Dim SubValue18 As Double = 0
        Dim SubValue19 As Double = 0
        Dim SubValue20 As Double
        Dim CurrLen1 As Double = 0
        Dim SubValue21 As Double = 0
        Dim SubValue22 As Double = 0
        Dim SubValue23 As Double

        Dim tqGraph1 As CadLib.GraphicsBlock = Nothing
        Dim tqGraph2 As CadLib.GraphicsBlock = Nothing

        ' The side outlines are used only when there are exactly two. Collection indexing starts
        ' at 1, so items 1 and 2 are the two faces of the wall. With any other count CurrLen1 and
        ' CurrLen2 stay 0 and no side deductions are gathered.
        If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
            tqGraph1 = wallSideObjs(1)
            ' A polyline outline on a Revit Wall is swapped for the outline that GetIntOutWallObj1
            ' returns before anything is measured or intersected.
            If TypeOf tqGraph1 Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                tqGraph1 = GetIntOutWallObj1(curEle, tqGraph1)
            End If
            ' CurrLen1 is this side's length and later makes up the length term of the rectangular
            ' formula.
            CurrLen1 = CTDbl(tqGraph1.CalcLen())

            ' The first pass keeps the rule's face flag and passes Nothing for floors, landings
            ' and the YX and LJY sets, filling SubValue8, 2, 11, 14, 6, 16, 21, 17 and 22. Its
            ' deductions go to colDeductions in the later collection slot, and the earlier slot
            ' gets a throwaway collection.
            GetWallModuleGirderBoardAreaByEntity(curEle, bCalcDtGirder, bCalcWallZG, bCalcTop, bCalcDtFace, bIsCalcArea, CGCondition, tqGraph1, 1, colTwall, curInterElements.colInterYZL, curInterElements.colInterPole, curInterElements.colInterMCD, curInterElements.listInterRFQPole,
                curInterElements.colInterHJD, colGirder, curInterElements.listInterRFQGirder, Nothing, Nothing, Nothing, Nothing, listTQSide, SubValue8, SubValue2, SubValue11, SubValue14, SubValue6, SubValue16, SubValue21, SubValue17, SubValue22, 0, 0, 0, 0, New Collection, colDeductions, SubValue3, curInterElements.colInterYZQ, SubValue5, curInterElements.colInterYZB, SubValue4, SubValue1, curInterElements.colInterYZZ)

            ' The second pass forces the face flag to True, adds floors, landings and the YX and
            ' LJY sets, and fills SubValue15, 20, 18 and 19. The deduction slots are swapped here,
            ' so colDeductions receives the records from the other output position.
            GetWallModuleGirderBoardAreaByEntity(curEle, bCalcDtGirder, bCalcWallZG, bCalcTop, True, bIsCalcArea, CGCondition, tqGraph1, 1, colTwall, curInterElements.colInterYZL, curInterElements.colInterPole, curInterElements.colInterMCD, curInterElements.listInterRFQPole,
                curInterElements.colInterHJD, colGirder, curInterElements.listInterRFQGirder, colFloor, curInterElements.colInterStairsLanding, colYX, colLJY, listTQSide, 0, 0, 0, 0, 0, 0, 0, 0, 0, SubValue15, SubValue20, SubValue18, SubValue19, colDeductions, New Collection, 0, curInterElements.colInterYZQ, 0, curInterElements.colInterYZB, 0, 0, curInterElements.colInterYZZ)

        End If
        ' Resetting here makes the second outline's passes build their own side list.
        listTQSide = Nothing

        Dim CurrLen2 As Double = 0
        If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
            tqGraph2 = wallSideObjs(2)
            If TypeOf tqGraph2 Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                tqGraph2 = GetIntOutWallObj1(curEle, tqGraph2)
            End If
            CurrLen2 = CTDbl(tqGraph2.CalcLen())
            ' The same accumulators as for side 1 are passed, so every sub value becomes a total
            ' over both sides of the wall.
            GetWallModuleGirderBoardAreaByEntity(curEle, bCalcDtGirder, bCalcWallZG, bCalcTop, bCalcDtFace, bIsCalcArea, CGCondition, tqGraph2, 1, colTwall, curInterElements.colInterYZL, curInterElements.colInterPole, curInterElements.colInterMCD, curInterElements.listInterRFQPole,
           curInterElements.colInterHJD, colGirder, curInterElements.listInterRFQGirder, Nothing, Nothing, Nothing, Nothing, listTQSide, SubValue8, SubValue2, SubValue11, SubValue14, SubValue6, SubValue16, SubValue21, SubValue17, SubValue22, 0, 0, 0, 0, New Collection, colDeductions, SubValue3, curInterElements.colInterYZQ, SubValue5, curInterElements.colInterYZB, SubValue4, SubValue1, curInterElements.colInterYZZ)

            ' This mirrors the second pass for side 1, with colDeductions again placed in the
            ' earlier slot.
            GetWallModuleGirderBoardAreaByEntity(curEle, bCalcDtGirder, bCalcWallZG, bCalcTop, True, bIsCalcArea, CGCondition, tqGraph2, 1, colTwall, curInterElements.colInterYZL, curInterElements.colInterPole, curInterElements.colInterMCD, curInterElements.listInterRFQPole,
          curInterElements.colInterHJD, colGirder, curInterElements.listInterRFQGirder, colFloor, curInterElements.colInterStairsLanding, colYX, colLJY, listTQSide, 0, 0, 0, 0, 0, 0, 0, 0, 0, SubValue15, SubValue20, SubValue18, SubValue19, colDeductions, New Collection, 0, curInterElements.colInterYZQ, 0, curInterElements.colInterYZB, 0, 0, curInterElements.colInterYZZ)

        End If

        sHeigh = SimplifyFormula(sHeigh)

        ' The hole threshold is scaled by 1000 × 1000 to match the square-millimetre sub values.
        ' The call fills SubValue33, which is later subtracted twice, and SubValue37, which is
        ' later added.
        CalcSubOverheightDoorWindowArea(curInterElements.colInterMCD, m_doc, m_app, curEle, CGCondition, mbHoleCondition * 1000 * 1000, SubValue33, SubValue37, colDeductions)

        Dim lenMcd = 0.0
        Dim colDTLen1 As Collection = Nothing
        Dim colDTLen2 As Collection = Nothing
        Dim colDTLen3 As Collection = Nothing
        Dim SubValue56 As Double = 0
        Dim phubz = 0.0

        ' When bCalcDt is set, CalcDTLen returns the extra length lenMcd and fills three length
        ' collections. The first and third of these go on to GetWallDTGirderAreaByEntity, which
        ' runs only when the YZKTB flag is also set.
        If bCalcDt Then

            lenMcd = CalcDTLen(colTwall, curInterElements.colInterPole, curInterElements.listInterRFQPole, colDTLen1, colDTLen2, colDTLen3, colDeductions)
            If bCalcDtYZKTB Then
                GetWallDTGirderAreaByEntity(curEle, colDTLen1, 1, colGirder, curInterElements.listInterRFQGirder, phubz, colFloor, Nothing, curInterElements.colInterPole, colDTLen3, SubValue56, SubValue15, colDeductions, SubValue3, curInterElements.colInterYZQ, SubValue5, curInterElements.colInterYZB, SubValue1, curInterElements.colInterYZZ, SubValue2, curInterElements.colInterYZL, condition100, 0)
            End If
        End If

        ' SubValue37 is filled whatever the rules are, so it is cleared here unless the door and
        ' window side rule is on. The checks below clear the other values whose rule flags are off
        ' in the same way.
        If Not bCalcMCDSide Then
            SubValue37 = 0
        End If

        If Not bCalcDt Then
            lenMcd = 0
            phubz = 0
            SubValue56 = 0
        End If

        If Not bCalcDtYZKTB Then
            SubValue56 = 0
            phubz = 0
        End If
        If Not bCalcDtFace Then
            SubValue21 = 0
        End If

        '楼层高修改部分
        Call BaseGraphy.GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        ' ZjcbTimes is the repeat count for added floors. GetAddfloor sets it when ZJCCondition is
        ' positive; otherwise it stays 0.
        Dim ZjcbTimes As Integer
        ' The quantity is worked out only above the height condition. Example: zcHeight 4500
        ' against CGCondition 3600 goes in, while 3000 against 3600 leaves calcResult unchanged.
        If zcHeight > CGCondition Then

            If isWallAmountByHeight = True Then
                calcResult.remark += "增加墙工程量。现场标高H=" + CTDbl(zcHeight) + "，增加内墙楼地面以上部分的成型模板工程量。"
            End If
            ZjcbTimes = 0
            ' Both heights are passed after CInt rounding to whole numbers. GetAddfloor returns
            ' the text for the floor count and sets ZjcbTimes, which is then appended to the
            ' characteristic, for example "-2次".
            If ZJCCondition > 0 Then
                calcResult.remark += GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloormode, ZjcbTimes) + "层重计墙模板+墙楼地面以上部分的成型模板工程量。"
                calcResult.characteristic = characteristic & "-" & ZjcbTimes & "次"
            End If


            ' Non-rectangular walls are measured from their Revit faces instead of from side
            ' lengths.
            If Not isRectWall Then


                Dim tripleSolid = curSolid
                Dim cfaces = colFace
                Dim SubValue63 As Double = 0
                For Each cFace As Face In cfaces
                    ' Revit face areas are in square feet, and multiplying by 0.3048 squared gives
                    ' square metres. Example: 10 ft² becomes about 0.929 m².
                    SubValue63 = SubValue63 + (cFace.Area * 0.3048 * 0.3048)
                Next

                Dim SubValue64 = 0.0

                ' The door and window side area is measured against the solid as it stands when
                ' this line runs. It is later subtracted along with the other deductions.
                If bCalcMCDSide Then
                    SubValue64 = GetTWallMCDSideArea(tripleSolid, colMCD)
                End If
                '***************************实体范围内得到需要扣除的面************************************
                If CGAreamode = "展开面积" Then '展开面积需要考虑洞口内墙面积
                    ' In this mode the solid is cut at the height zcDownHeight + CGCondition,
                    ' converted from millimetres to feet by dividing by 304.8. Example: 0 + 3600
                    ' gives about 11.81 ft. The face total is then rebuilt from the faces
                    ' GetNeedDedctionFace1 returns against the cut solid.
                    SubValue63 = 0
                    Dim p111 = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    tripleSolid = BooleanOperationsUtils.CutWithHalfSpace(tripleSolid, p111)
                    Dim cfaces111 As New List(Of Face)

                    For Each ccface As Face In cfaces
                        For Each ccface1 As Face In GetNeedDedctionFace1(ccface, tripleSolid)
                            SubValue63 = SubValue63 + (ccface1.Area * 0.3048 * 0.3048)
                            cfaces111.Add(ccface1)
                        Next
                    Next
                    ' From here on, cfaces holds the clipped faces, so the intersection call and
                    ' the face-sum fallbacks all use the cut geometry.
                    cfaces = cfaces111

                    Dim cfatcrs111 As New List(Of Face)
                    For Each ccface As Face In colDtFace
                        For Each ccface1 As Face In GetNeedDedctionFace1(ccface, tripleSolid)
                            cfatcrs111.Add(ccface1)
                        Next
                    Next
                End If

                ' Returns one area per neighbouring category, in square metres, all measured
                ' against the possibly cut solid. The result below subtracts every one of them.
                Dim LitpmodelArea11 = GetTQIntersectArea(tripleSolid, bCalcDtGirder, bCalcWallZG, bCalcTop, bCalcDtFace, cfaces, bCalcDt, colDtFace, bCalcDtYZKTB, curInterElements, colDeductions, calcItem)

                ' The extra face area from colDtFace counts only when the size rule is on.
                Dim SubValue65 As Double = IIf(bCalcDt, colDtFace.Sum(Function(a111) a111.Area) * 0.3048 * 0.3048, 0)

                ' Door and window overlap is taken out of that extra area only when the area is
                ' positive. Example: 5.2 − 0.8 gives 4.4, and a zero area stays 0.
                If SubValue65 > 0 Then SubValue65 -= LitpmodelArea11.interMCDModule Else SubValue65 = 0

                ' In projection mode a positive polygonWallArea is counted twice, once per side.
                ' Otherwise the summed face area is used.
                If CGAreamode = "水平投影面积" Then
                    If polygonWallArea > 0 Then
                        calcResult.formula = "2×" & CTDbl(polygonWallArea) & "+" & CTDbl(SubValue65)
                        calcResult.result = polygonWallArea * 2 + SubValue65
                    Else
                        Dim agv1 = cfaces.Sum(Function(a121) a121.Area) * 0.3048 * 0.3048
                        calcResult.formula = CTDbl(agv1) & "+" & CTDbl(SubValue65)
                        calcResult.result = agv1 + SubValue65
                    End If
                    '***********************计算面积-其他实体面积****************************************************

                    calcResult.formula += "-(" & CTDbl(SubValue64) & "-" & CTDbl(LitpmodelArea11.interYZZModule) & "-" & CTDbl(LitpmodelArea11.interYZLModule) & "-" & CTDbl(LitpmodelArea11.interYZQModule) & "-" & CTDbl(LitpmodelArea11.interYZNEQModule) & "-" & CTDbl(LitpmodelArea11.interYZBModule) & "-" & CTDbl(LitpmodelArea11.interYZYTBModule) & "-" & CTDbl(LitpmodelArea11.interYZKTBModule) & "-" & CTDbl(LitpmodelArea11.interYZLTModule) & "-" & CTDbl(LitpmodelArea11.interZDModule) & "-" & CTDbl(LitpmodelArea11.interZMModule) & "-" &
                        CTDbl(LitpmodelArea11.interJCLModule) & "-" & CTDbl(LitpmodelArea11.interJSJModule) & "-" & CTDbl(LitpmodelArea11.interMTJModule) & "-" & CTDbl(LitpmodelArea11.interDLJCModule) & "-" & CTDbl(LitpmodelArea11.interSBJCModule) & "-" & CTDbl(LitpmodelArea11.interTXJCModule) & "-" & CTDbl(LitpmodelArea11.interPoleModule) & "-" & CTDbl(LitpmodelArea11.InterRFQPoleModule) & "-" & CTDbl(LitpmodelArea11.interHJDModule) & "-" & CTDbl(LitpmodelArea11.interTWallModule) & "-" &
                        CTDbl(LitpmodelArea11.interGirderModule) & "-" & CTDbl(LitpmodelArea11.InterRFQGirderModule) & "-" & CTDbl(LitpmodelArea11.interBoardModule) & "-" & CTDbl(LitpmodelArea11.interStairsModule) & "-" & CTDbl(LitpmodelArea11.interStairsLandingModule) & "-" & CTDbl(LitpmodelArea11.interYXModule) & "-" & CTDbl(LitpmodelArea11.interLJYModule) & "-" & CTDbl(LitpmodelArea11.interLBModule)

                    ' Subtracts all 28 category areas together with the door and window side area
                    ' from the gross value.
                    calcResult.result -= (LitpmodelArea11.interYZZModule + LitpmodelArea11.interYZLModule + LitpmodelArea11.interYZQModule + LitpmodelArea11.interYZNEQModule + LitpmodelArea11.interYZBModule + LitpmodelArea11.interYZYTBModule + LitpmodelArea11.interYZKTBModule + LitpmodelArea11.interYZLTModule + LitpmodelArea11.interZDModule + LitpmodelArea11.interZMModule +
                                         LitpmodelArea11.interJCLModule + LitpmodelArea11.interJSJModule + LitpmodelArea11.interMTJModule + LitpmodelArea11.interDLJCModule + LitpmodelArea11.interSBJCModule + LitpmodelArea11.interTXJCModule + LitpmodelArea11.interPoleModule + LitpmodelArea11.InterRFQPoleModule + LitpmodelArea11.interHJDModule + LitpmodelArea11.interTWallModule +
                                         LitpmodelArea11.interGirderModule + LitpmodelArea11.InterRFQGirderModule + LitpmodelArea11.interBoardModule + LitpmodelArea11.interStairsModule + LitpmodelArea11.interStairsLandingModule + LitpmodelArea11.interYXModule + LitpmodelArea11.interLJYModule + LitpmodelArea11.interLBModule + SubValue64)
                Else

                    ' With exactly two faces, the area summed over both is used.
                    If colFace.Count = 2 Then
                        calcResult.formula = CTDbl(SubValue63) & "+" & CTDbl(SubValue65)
                        calcResult.result = SubValue63 + SubValue65
                    Else
                        ' If the face count is anything other than two, the area comes from the
                        ' current cfaces list, which has already been clipped in "展开面积" mode.
                        Dim tripleArea = cfaces.Sum(Function(a121) a121.Area) * 0.3048 * 0.3048
                        calcResult.formula = CTDbl(tripleArea) & "+" & CTDbl(SubValue65)
                        calcResult.result = tripleArea + SubValue65
                    End If

                    calcResult.formula += "-(" & CTDbl(SubValue64) & "-" & CTDbl(LitpmodelArea11.interYZZModule) & "-" & CTDbl(LitpmodelArea11.interYZLModule) & "-" & CTDbl(LitpmodelArea11.interYZQModule) & "-" & CTDbl(LitpmodelArea11.interYZNEQModule) & "-" & CTDbl(LitpmodelArea11.interYZBModule) & "-" & CTDbl(LitpmodelArea11.interYZYTBModule) & "-" & CTDbl(LitpmodelArea11.interYZKTBModule) & "-" & CTDbl(LitpmodelArea11.interYZLTModule) & "-" & CTDbl(LitpmodelArea11.interZDModule) & "-" & CTDbl(LitpmodelArea11.interZMModule) & "-" &
                        CTDbl(LitpmodelArea11.interJCLModule) & "-" & CTDbl(LitpmodelArea11.interJSJModule) & "-" & CTDbl(LitpmodelArea11.interMTJModule) & "-" & CTDbl(LitpmodelArea11.interDLJCModule) & "-" & CTDbl(LitpmodelArea11.interSBJCModule) & "-" & CTDbl(LitpmodelArea11.interTXJCModule) & "-" & CTDbl(LitpmodelArea11.interPoleModule) & "-" & CTDbl(LitpmodelArea11.InterRFQPoleModule) & "-" & CTDbl(LitpmodelArea11.interHJDModule) & "-" & CTDbl(LitpmodelArea11.interTWallModule) & "-" &
                        CTDbl(LitpmodelArea11.interGirderModule) & "-" & CTDbl(LitpmodelArea11.InterRFQGirderModule) & "-" & CTDbl(LitpmodelArea11.interBoardModule) & "-" & CTDbl(LitpmodelArea11.interStairsModule) & "-" & CTDbl(LitpmodelArea11.interStairsLandingModule) & "-" & CTDbl(LitpmodelArea11.interYXModule) & "-" & CTDbl(LitpmodelArea11.interLJYModule) & "-" & CTDbl(LitpmodelArea11.interLBModule)

                    ' Applies the same deduction sum as the projection branch, so the two area
                    ' modes differ only in their gross term.
                    calcResult.result -= (LitpmodelArea11.interYZZModule + LitpmodelArea11.interYZLModule + LitpmodelArea11.interYZQModule + LitpmodelArea11.interYZNEQModule + LitpmodelArea11.interYZBModule + LitpmodelArea11.interYZYTBModule + LitpmodelArea11.interYZKTBModule + LitpmodelArea11.interYZLTModule + LitpmodelArea11.interZDModule + LitpmodelArea11.interZMModule +
                                         LitpmodelArea11.interJCLModule + LitpmodelArea11.interJSJModule + LitpmodelArea11.interMTJModule + LitpmodelArea11.interDLJCModule + LitpmodelArea11.interSBJCModule + LitpmodelArea11.interTXJCModule + LitpmodelArea11.interPoleModule + LitpmodelArea11.InterRFQPoleModule + LitpmodelArea11.interHJDModule + LitpmodelArea11.interTWallModule +
                                         LitpmodelArea11.interGirderModule + LitpmodelArea11.InterRFQGirderModule + LitpmodelArea11.interBoardModule + LitpmodelArea11.interStairsModule + LitpmodelArea11.interStairsLandingModule + LitpmodelArea11.interYXModule + LitpmodelArea11.interLJYModule + LitpmodelArea11.interLBModule + SubValue64)

                End If

            Else
                ' A rectangular wall with no flagged items is measured as side length times
                ' height, minus the accumulated square-millimetre deductions.
                If Not bCalcStairs Then

                    Dim tripleArea = curSolid
                    Dim faces111 = colFace
                    If CGAreamode = "展开面积" Then
                        ' The solid and faces are cut the same way as in the non-rectangular path
                        ' before the intersection call.
                        Dim p111 = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        tripleArea = BooleanOperationsUtils.CutWithHalfSpace(tripleArea, p111)
                        Dim faces11121 As New List(Of Face)
                        For Each cfaceaaaw1 As Face In faces111
                            For Each cfaceaaaw As Face In GetNeedDedctionFace1(cfaceaaaw1, tripleArea)
                                Dim e111 = cfaceaaaw.Area
                                faces11121.Add(cfaceaaaw)
                            Next
                        Next
                        faces111 = faces11121
                    End If

                    ' This overload adds into SubValue17, SubValue16 and SubValue15 using the
                    ' separate girder and floor sets. Its return value is not used here.
                    GetTQIntersectArea(tripleArea, bCalcDtGirder, bCalcWallZG, bCalcTop, bCalcDtFace, faces111, curInterElements.colInterPole, curInterElements.listInterRFQPole, colTwall, colGirder, colGirderB, curInterElements.listInterRFQGirder, SubValue17, colFloor, colFloorB, SubValue16, SubValue15, calcItem)

                    ' This height comparison only decides which formula text is produced. The
                    ' numeric result expression is identical in both branches.
                    If downHeight - CGCondition > zcDownHeight Then

                        If bCalcStairsLanding Then
                            calcResult.formula = "(" & CTDbl(CurrLen1 / 1000 + CurrLen2 / 1000) & "-(" & CTDbl(SubValue9 / 1000 + SubValue10 / 1000) & "+" & CTDbl(SubValue12 / 1000 + SubValue13 / 1000) & "+" & CTDbl(lenMcd / 1000) & "-" & CTDbl(SubValue7 / 1000) & "-" & CTDbl(SubValue23 / 1000) & ")×" & CTDbl(heightPara / 1000) & "-" & CTDbl(condition100 / 1000) & "-" & CTDbl(SubValue33 / 1000 / 1000) & "+" & CTDbl(SubValue37 / 1000 / 1000) & "-" &
                                CTDbl(SubValue1 / 1000 / 1000) & "-" & CTDbl(SubValue2 / 1000 / 1000) & "-" & CTDbl(SubValue3 / 1000 / 1000) & "-" & CTDbl(SubValue4 / 1000 / 1000) & "-" & CTDbl(SubValue5 / 1000 / 1000) & "-" & CTDbl(SubValue6 / 1000 / 1000) & "-" & CTDbl(SubValue11 / 1000 / 1000) & "-" & CTDbl(SubValue14 / 1000 / 1000) & "-" & CTDbl(SubValue8 / 1000 / 1000) & "-" & CTDbl(SubValue56 / 1000 / 1000) & "-" & CTDbl(phubz / 1000 / 1000) & "-" &
                                CTDbl(SubValue21 / 1000 / 1000) & "-" & CTDbl(SubValue22 / 1000 / 1000) & "-" & CTDbl(SubValue16 / 1000 / 1000) & "-" & CTDbl(SubValue17 / 1000 / 1000) & "-" & CTDbl(SubValue15 / 1000 / 1000) & "-" & CTDbl(SubValue20 / 1000 / 1000) & "-" & CTDbl(SubValue18 / 1000 / 1000) & "-" & CTDbl(SubValue19 / 1000 / 1000)
                        Else
                            calcResult.formula = "(" & CTDbl(CurrLen1 / 1000 + CurrLen2 / 1000) & "-(" & CTDbl(SubValue9 / 1000 + SubValue10 / 1000) & "+" & CTDbl(SubValue12 / 1000 + SubValue13 / 1000) & "-" & CTDbl(SubValue7 / 1000) & "+" & CTDbl(lenMcd / 1000) & "-" & CTDbl(SubValue23 / 1000) & ")×" & CTDbl(heightPara / 1000) & "-" & CTDbl(condition100 / 1000) & "-" & CTDbl(SubValue33 / 1000 / 1000) & "+" & CTDbl(SubValue37 / 1000 / 1000) & "-" &
                                CTDbl(SubValue1 / 1000 / 1000) & "-" & CTDbl(SubValue2 / 1000 / 1000) & "-" & CTDbl(SubValue3 / 1000 / 1000) & "-" & CTDbl(SubValue4 / 1000 / 1000) & "-" & CTDbl(SubValue5 / 1000 / 1000) & "-" & CTDbl(SubValue6 / 1000 / 1000) & "-" & CTDbl(SubValue11 / 1000 / 1000) & "-" & CTDbl(SubValue14 / 1000 / 1000) & "-" & CTDbl(SubValue8 / 1000 / 1000) & "-" & CTDbl(SubValue56 / 1000 / 1000) & "-" & CTDbl(phubz / 1000 / 1000) & "-" &
                                CTDbl(SubValue21 / 1000 / 1000) & "-" & CTDbl(SubValue22 / 1000 / 1000) & "-" & CTDbl(SubValue16 / 1000 / 1000) & "-" & CTDbl(SubValue17 / 1000 / 1000) & "-" & CTDbl(SubValue15 / 1000 / 1000) & "-" & CTDbl(SubValue20 / 1000 / 1000) & "-" & CTDbl(SubValue18 / 1000 / 1000) & "-" & CTDbl(SubValue19 / 1000 / 1000)
                        End If

                        ' Example: sides of 5000 and 5000, heightPara 3000, condition100 0 and no
                        ' deductions give 10000 × 3000 / 1,000,000 = 30 m². SubValue23 and
                        ' SubValue33 are subtracted twice, and SubValue37 is added.
                        calcResult.result = ((CurrLen1 + CurrLen2 - (SubValue9 + SubValue10 + SubValue12 + SubValue13) + lenMcd - SubValue7 - SubValue23 * 2) * (heightPara - condition100) - SubValue33 * 2 + SubValue37) / 1000 / 1000 -
                            SubValue1 / 1000 / 1000 -
                            SubValue2 / 1000 / 1000 -
                            SubValue3 / 1000 / 1000 -
                            SubValue4 / 1000 / 1000 -
                            SubValue5 / 1000 / 1000 -
                            SubValue6 / 1000 / 1000 -
                            SubValue11 / 1000 / 1000 -
                            SubValue14 / 1000 / 1000 -
                            SubValue8 / 1000 / 1000 -
                            SubValue56 / 1000 / 1000 -
                            phubz / 1000 / 1000 -
                            SubValue21 / 1000 / 1000 -
                            SubValue22 / 1000 / 1000 -
                            SubValue16 / 1000 / 1000 -
                            SubValue17 / 1000 / 1000 -
                            SubValue15 / 1000 / 1000 -
                            SubValue20 / 1000 / 1000 -
                            SubValue18 / 1000 / 1000 -
                            SubValue19 / 1000 / 1000
                    Else
                        If bCalcStairsLanding Then
                            calcResult.formula = "(" & CTDbl(CurrLen1 / 1000 + CurrLen2 / 1000) & "-(" & CTDbl(SubValue9 / 1000 + SubValue10 / 1000) & "+" & CTDbl(SubValue12 / 1000 + SubValue13 / 1000) & "+" & CTDbl(lenMcd / 1000) & "-" & CTDbl(SubValue7 / 1000) & "-" & CTDbl(SubValue23 / 1000) & ")×" & CTDbl(heightPara / 1000) & "-" & CTDbl(condition100 / 1000) & "-" & CTDbl(SubValue33 / 1000 / 1000) & "+" & CTDbl(SubValue37 / 1000 / 1000) & "-" &
                                CTDbl(SubValue1 / 1000 / 1000) & "-" & CTDbl(SubValue2 / 1000 / 1000) & "-" & CTDbl(SubValue3 / 1000 / 1000) & "-" & CTDbl(SubValue4 / 1000 / 1000) & "-" & CTDbl(SubValue5 / 1000 / 1000) & "-" & CTDbl(SubValue6 / 1000 / 1000) & "-" & CTDbl(SubValue11 / 1000 / 1000) & "-" & CTDbl(SubValue14 / 1000 / 1000) & "-" & CTDbl(SubValue8 / 1000 / 1000) & "-" & CTDbl(SubValue56 / 1000 / 1000) & "-" & CTDbl(phubz / 1000 / 1000) & "-" &
                                CTDbl(SubValue21 / 1000 / 1000) & "-" & CTDbl(SubValue22 / 1000 / 1000) & "-" & CTDbl(SubValue16 / 1000 / 1000) & "-" & CTDbl(SubValue17 / 1000 / 1000) & "-" & CTDbl(SubValue15 / 1000 / 1000) & "-" & CTDbl(SubValue20 / 1000 / 1000) & "-" & CTDbl(SubValue18 / 1000 / 1000) & "-" & CTDbl(SubValue19 / 1000 / 1000)
                        Else
                            calcResult.formula = "(" & CTDbl(CurrLen1 / 1000 + CurrLen2 / 1000) & "-(" & CTDbl(SubValue9 / 1000 + SubValue10 / 1000) & "+" & CTDbl(SubValue12 / 1000 + SubValue13 / 1000) & "+" & CTDbl(lenMcd / 1000) & "-" & CTDbl(SubValue7 / 1000) & "-" & CTDbl(SubValue23 / 1000) & ")×" & CTDbl(heightPara / 1000) & "-" & CTDbl(condition100 / 1000) & "-" & CTDbl(SubValue33 / 1000 / 1000) & "+" & CTDbl(SubValue37 / 1000 / 1000) & "-" &
                                CTDbl(SubValue1 / 1000 / 1000) & "-" & CTDbl(SubValue2 / 1000 / 1000) & "-" & CTDbl(SubValue3 / 1000 / 1000) & "-" & CTDbl(SubValue4 / 1000 / 1000) & "-" & CTDbl(SubValue5 / 1000 / 1000) & "-" & CTDbl(SubValue6 / 1000 / 1000) & "-" & CTDbl(SubValue11 / 1000 / 1000) & "-" & CTDbl(SubValue14 / 1000 / 1000) & "-" & CTDbl(SubValue8 / 1000 / 1000) & "-" & CTDbl(SubValue56 / 1000 / 1000) & "-" & CTDbl(phubz / 1000 / 1000) & "-" &
                                CTDbl(SubValue21 / 1000 / 1000) & "-" & CTDbl(SubValue22 / 1000 / 1000) & "-" & CTDbl(SubValue16 / 1000 / 1000) & "-" & CTDbl(SubValue17 / 1000 / 1000) & "-" & CTDbl(SubValue15 / 1000 / 1000) & "-" & CTDbl(SubValue20 / 1000 / 1000) & "-" & CTDbl(SubValue18 / 1000 / 1000) & "-" & CTDbl(SubValue19 / 1000 / 1000)
                        End If


                        calcResult.result = ((CurrLen1 + CurrLen2 - (SubValue9 + SubValue10 + SubValue12 + SubValue13) + lenMcd - SubValue7 - SubValue23 * 2) * (heightPara - condition100) - SubValue33 * 2 + SubValue37) / 1000 / 1000 - SubValue1 / 1000 / 1000 - SubValue2 / 1000 / 1000 - SubValue3 / 1000 / 1000 - SubValue4 / 1000 / 1000 - SubValue5 / 1000 / 1000 - SubValue6 / 1000 / 1000 - SubValue11 / 1000 / 1000 - SubValue14 / 1000 / 1000 - SubValue8 / 1000 / 1000 - SubValue56 / 1000 / 1000 - phubz / 1000 / 1000 - SubValue21 / 1000 / 1000 - SubValue22 / 1000 / 1000 - SubValue16 / 1000 / 1000 - SubValue17 / 1000 / 1000 - SubValue15 / 1000 / 1000 - SubValue20 / 1000 / 1000 - SubValue18 / 1000 / 1000 - SubValue19 / 1000 / 1000
                    End If


                Else
                    ' A rectangular wall with flagged items combines a length term with face-based
                    ' category deductions.
                    Dim tripleArea = curSolid
                    Dim face111 = colFace
                    Dim SubValue62 As Double = 0
                    For Each sface As Face In face111
                        SubValue62 += sface.Area * 0.3048 * 0.3048
                    Next
                    '加上去除已算的坡度板旁边的面积，坡度板不割
                    Dim cfaces111 = colDtFace
                    Dim pdbside As Double = 0
                    Dim cfatcrs = New List(Of Face)
                    ' Only the colDtFace faces that GetNeedDedctionFace1 keeps against the solid
                    ' stay in the list. Their count sets the extra length below.
                    For Each faceaaaw1 As Face In cfaces111
                        For Each faceaaaw As Face In GetNeedDedctionFace1(faceaaaw1, tripleArea)
                            pdbside += faceaaaw.Area * 0.3048 * 0.3048
                            cfatcrs.Add(faceaaaw)
                        Next
                    Next
                    cfaces111 = cfatcrs
                    '***************************实体范围内得到需要扣除的面************************************
                    If CGAreamode = "展开面积" Then '展开面积需要考虑洞口内墙面积
                        SubValue62 = 0
                        Dim p111 = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        tripleArea = BooleanOperationsUtils.CutWithHalfSpace(tripleArea, p111)
                        Dim cfaces11121 As New List(Of Face)

                        For Each cface As Face In face111
                            For Each cface1 As Face In GetNeedDedctionFace1(cface, tripleArea)
                                SubValue62 = SubValue62 + (cface1.Area * 0.3048 * 0.3048)
                                cfaces11121.Add(cface1)
                            Next
                        Next
                        face111 = cfaces11121
                        pdbside = 0
                        Dim cfatcrs11121111 As New List(Of Face)
                        For Each ccface As Face In cfaces111
                            For Each ccface1 As Face In GetNeedDedctionFace1(ccface, tripleArea)
                                pdbside = pdbside + (ccface1.Area * 0.3048 * 0.3048)
                                cfatcrs11121111.Add(ccface1)
                            Next
                        Next
                        cfaces111 = cfatcrs11121111
                    End If

                    ' The category areas come back in square metres and are subtracted directly,
                    ' without the millimetre scaling used on the length term.
                    Dim LitpmodelArea11 = GetTQIntersectArea(tripleArea, bCalcDtGirder, bCalcWallZG, bCalcTop, bCalcDtFace, face111, bCalcDt, cfaces111, bCalcDtYZKTB, curInterElements, colDeductions, calcItem)


                    Dim SubValue64 = 0.0
                    If bCalcMCDSide Then
                        SubValue64 = GetTWallMCDSideArea(tripleArea, colMCD)
                    End If

                    ' Each retained face adds one ply of length. Example: 3 faces with ply 200 add
                    ' 600.
                    lenMcd = cfaces111.Count * ply
                    calcResult.formula = "(" & CTDbl(CurrLen1 / 1000 + CurrLen2 / 1000) & "+" & CTDbl(lenMcd / 1000) & ")×" & CTDbl(heightPara / 1000) & "-" & CTDbl(condition100 / 1000) & "+" & CTDbl(SubValue64) & "-" &
                        CTDbl(LitpmodelArea11.interYZZModule) & "-" & CTDbl(LitpmodelArea11.interYZLModule) & "-" & CTDbl(LitpmodelArea11.interYZQModule) & "-" & CTDbl(LitpmodelArea11.interYZNEQModule) & "-" & CTDbl(LitpmodelArea11.interYZBModule) & "-" & CTDbl(LitpmodelArea11.interYZYTBModule) & "-" & CTDbl(LitpmodelArea11.interYZKTBModule) & "-" & CTDbl(LitpmodelArea11.interYZLTModule) & "-" & CTDbl(LitpmodelArea11.interZDModule) & "-" & CTDbl(LitpmodelArea11.interZMModule) & "-" &
                        CTDbl(LitpmodelArea11.interPoleModule) & "-" & CTDbl(LitpmodelArea11.interJCLModule) & "-" & CTDbl(LitpmodelArea11.interJSJModule) & "-" & CTDbl(LitpmodelArea11.interMTJModule) & "-" & CTDbl(LitpmodelArea11.interDLJCModule) & "-" & CTDbl(LitpmodelArea11.interSBJCModule) & "-" & CTDbl(LitpmodelArea11.interTXJCModule) & "-" & CTDbl(LitpmodelArea11.InterRFQPoleModule) & "-" & CTDbl(LitpmodelArea11.interHJDModule) & "-" & CTDbl(LitpmodelArea11.interTWallModule) & "-" &
                        CTDbl(LitpmodelArea11.interGirderModule) & "-" & CTDbl(LitpmodelArea11.InterRFQGirderModule) & "-" & CTDbl(LitpmodelArea11.interBoardModule) & "-" & CTDbl(LitpmodelArea11.interStairsModule) & "-" & CTDbl(LitpmodelArea11.interStairsLandingModule) & "-" & CTDbl(LitpmodelArea11.interMCDModule) & "-" & CTDbl(LitpmodelArea11.interYXModule) & "-" & CTDbl(LitpmodelArea11.interLJYModule) & "-" & CTDbl(LitpmodelArea11.interLBModule)
                    ' Example: (5000 + 5000 + 600) × 3000 / 1,000,000 = 31.8, minus the category
                    ' areas, plus SubValue64. Unlike the other branches, the door and window side
                    ' area is added here rather than subtracted.
                    calcResult.result = (CurrLen1 + CurrLen2 + lenMcd) * (heightPara - condition100) / 1000 / 1000 - (LitpmodelArea11.interYZZModule + LitpmodelArea11.interYZLModule + LitpmodelArea11.interYZQModule + LitpmodelArea11.interYZNEQModule + LitpmodelArea11.interYZBModule + LitpmodelArea11.interYZYTBModule + LitpmodelArea11.interYZKTBModule + LitpmodelArea11.interYZLTModule + LitpmodelArea11.interZDModule +
                        LitpmodelArea11.interJCLModule + LitpmodelArea11.interJSJModule + LitpmodelArea11.interMTJModule + LitpmodelArea11.interDLJCModule + LitpmodelArea11.interSBJCModule + LitpmodelArea11.interTXJCModule + LitpmodelArea11.interZMModule + LitpmodelArea11.interPoleModule + LitpmodelArea11.InterRFQPoleModule + LitpmodelArea11.interHJDModule + LitpmodelArea11.interTWallModule +
                        LitpmodelArea11.interGirderModule + LitpmodelArea11.InterRFQGirderModule + LitpmodelArea11.interBoardModule + LitpmodelArea11.interStairsModule + LitpmodelArea11.interStairsLandingModule + LitpmodelArea11.interMCDModule + LitpmodelArea11.interYXModule + LitpmodelArea11.interLBModule + LitpmodelArea11.interLJYModule) + SubValue64
                End If
            End If

            ' When CGSplitmode is "展开面积" and ZJCCondition is above zero, the whole formula and
            ' result are multiplied by ZjcbTimes.
            If ZJCCondition > 0 AndAlso CGSplitmode = "展开面积" Then

                ' The parentheses make the multiplier apply to the whole formula text. With
                ' ZjcbTimes of 2, a result of 30 becomes 60.
                calcResult.formula = "(" & calcResult.formula & ")×" & ZjcbTimes
                calcResult.result *= ZjcbTimes

            End If

            ' Runs last, after the result is final, and gets all the deduction records gathered by
            ' the side passes, the door and window call and the intersection calls.
            GetDedectionsCheckContent(colFace, colDeductions, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)

        End If

    End Sub

End Class
