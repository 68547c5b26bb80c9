' Works out a wall element's quantity as an area (CalcJbqArea) or a length (CalcJbqLen), adding a
' readable formula string and a numeric result to a CalcResult. Both methods first check the rule
' list arrRule to decide which class-level collections of neighbouring elements (poles, walls,
' beams, boards, openings) take part in deductions, and combine those collections with
' AddTwoCollection. When isRectWall is set, the 2D side, length and strip routines are used;
' otherwise the area comes from the element's Revit solid and faces. Lengths are divided by 1000,
' and areas by 1000 twice, before they enter the formula and result. Each method gathers deduction
' records in ruleAreaWenKongJian and hands them to GetDedectionsCheckContent as its last step.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CPTCalc.SqlServerCe
Imports CptLib
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' In the rectangular branch the formula and result are appended to whatever calcResult already
    ''' holds, while the non-rectangular branch overwrites both. subArea and the door, hole, window
    ''' and mlc formula texts are used only when the rule contains GetTwoDtDoorHoleWindowsMLCWall;
    ''' otherwise they contribute 0 and empty text. Faces is indexed at 0 in the non-rectangular
    ''' branch when polygonWallArea is not positive, so it must then hold at least one face.
    ''' </summary>
    Private Sub CalcJbqArea(wallLen As Double, Faces As List(Of Autodesk.Revit.DB.Face), arrRule As ArrayList,
                            colCT1 As Microsoft.VisualBasic.Collection, colCT2 As Microsoft.VisualBasic.Collection, subArea As Double, ByVal doorFormula As String, ByVal holeFormula As String, ByVal windowsFormula As String,
                            ByVal mlcFormula As String, ByRef calcResult As CalcResult, countItem As String)
        Dim areaKpoleCol As Microsoft.VisualBasic.Collection = Nothing '柱列表
        Dim areaQpoleCol As Microsoft.VisualBasic.Collection = Nothing 'Qpole列表
        ' Intermediate result of the first pole merge; it is then combined with the constructional
        ' pole collection into areaKpoleQpolGpleSumCol.
        Dim areaKpoleQpolCol As Microsoft.VisualBasic.Collection = Nothing
        Dim areaGpoleCol As Microsoft.VisualBasic.Collection = Nothing '构造柱
        Dim areaKpoleQpolGpleSumCol As Microsoft.VisualBasic.Collection = Nothing

        Dim areaTwallCol As Microsoft.VisualBasic.Collection = Nothing  '剪力墙列表
        Dim areaQwallCol As Microsoft.VisualBasic.Collection = Nothing  '人防墙
        Dim areaJbqCol As Microsoft.VisualBasic.Collection = Nothing '矩形异型柱
        Dim areaTwallQwallSumCol As Microsoft.VisualBasic.Collection = Nothing

        Dim areaQlCol As Microsoft.VisualBasic.Collection = Nothing '圈梁
        Dim areaFlCol As Microsoft.VisualBasic.Collection = Nothing '斜梁
        Dim areaGlCol As Microsoft.VisualBasic.Collection = Nothing '过梁
        Dim areaCtc1Col As Microsoft.VisualBasic.Collection = Nothing
        Dim areaCtc2Col As Microsoft.VisualBasic.Collection = Nothing
        Dim areaQlFlCol As Microsoft.VisualBasic.Collection = Nothing
        Dim areaQlFlGlCol As Microsoft.VisualBasic.Collection = Nothing
        Dim areaJtAddAreaQlAreaFlAreaGlAreaCol As Microsoft.VisualBasic.Collection = Nothing

        Dim areaGirderCol As Microsoft.VisualBasic.Collection = Nothing '梁
        Dim areaFloorCol As Microsoft.VisualBasic.Collection = Nothing '板
        Dim areaMCDCol As Microsoft.VisualBasic.Collection = Nothing '查墙体面积时 减去门窗洞时所用到的门窗洞集合

        ' Set when the rule contains GetJbqXiantXingKong and passed to
        ' GetWallOverGirderBoardPlyByEntity, which gives the height deducted in the rectangular
        ' branch.
        Dim isXiangJiaoQiLiangKong As Boolean = False

        ' Gates the caller-supplied opening deduction: subAreaValue and the door, hole, window and
        ' mlc texts stay 0 or empty unless this is True.
        Dim isCalcMJTQK As Boolean = False

        ' Height returned by GetWallOverGirderBoardPlyByEntity; it is subtracted from the wall
        ' height before multiplying by the length.
        Dim intWallHeight As Double = 0
        ' Passed to GetWallOverGirderBoardPlyByEntity and then written into the formula directly
        ' after the length-times-height term.
        Dim pendQfgctFormula As String = ""
        Dim subAreaValue As Double = 0

        Dim cDoor As String = String.Empty,
            cHole As String = String.Empty,
            cWindows As String = String.Empty,
            cMlc As String = String.Empty
        ' Shared sink for deduction records: the pole, wall, side and strip routines all receive
        ' it, and GetDedectionsCheckContent reads it at the end.
        Dim ruleAreaWenKongJian As New Microsoft.VisualBasic.Collection '按规面积结果集合

        '按照地上计算规则获取相应扣减的构件集合
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱类构件  则将所有柱放在一个集合里
            If arrRule.Contains(MemoryProperDataClass.GetPole) Then

                ' The local name now points at the same class-level collection object; selection
                ' only decides which collections are visible to the later routines.
                areaKpoleCol = colKPole
            End If

            If arrRule.Contains(MemoryProperDataClass.GetQPole) Then
                areaQpoleCol = colQPole
            End If
            If arrRule.Contains(MemoryProperDataClass.GetGou3Pole) Then
                areaGpoleCol = colGPole
            End If
            ' Chained merges: after the second call, areaKpoleQpolGpleSumCol holds whichever of
            ' the framing, Q and constructional pole groups the rule selected.
            AddTwoCollection(areaKpoleCol, areaQpoleCol, areaKpoleQpolCol)
            AddTwoCollection(areaKpoleQpolCol, areaGpoleCol, areaKpoleQpolGpleSumCol)

            '如果规则中有墙类构件  则将墙全部放到一个集合中
            If arrRule.Contains(MemoryProperDataClass.GetTwoDtWall) Then
                areaTwallCol = colTwall
            End If
            If arrRule.Contains(MemoryProperDataClass.GetQwall) Then
                areaQwallCol = colQwall
            End If

            If arrRule.Contains(MemoryProperDataClass.GetJbq) Then
                areaJbqCol = colJBQ
            End If

            AddTwoCollection(areaTwallCol, areaQwallCol, areaTwallQwallSumCol)
            ' The JBQ collection is merged into the same wall total, so in the rectangular branch
            ' it is deducted together with the other walls. The non-rectangular branch instead
            ' receives areaJbqCol directly.
            AddTwoCollection(areaJbqCol, Nothing, areaTwallQwallSumCol)

            '如果规则中有梁 板类构件
            If arrRule.Contains(MemoryProperDataClass.GetGirder) Then
                areaGirderCol = colGirder
            End If

            If arrRule.Contains(MemoryProperDataClass.GetFloor) Then
                areaFloorCol = colFloor
            End If

            If arrRule.Contains(MemoryProperDataClass.GetQL) Then
                areaQlCol = colQL
            End If
            If arrRule.Contains(MemoryProperDataClass.GetFL) Then
                areaFlCol = colFL
            End If
            AddTwoCollection(areaQlCol, areaFlCol, areaQlFlCol)
            If arrRule.Contains(MemoryProperDataClass.GetGL) Then
                areaGlCol = colGL
            End If
            If arrRule.Contains(MemoryProperDataClass.GetCt) Then
                ' GetCt selects both CT collections, but they go to different places: CT2 joins
                ' the beam total used by the rectangular branch, and CT1 is passed only to
                ' GetJBQIntersectArea.
                areaCtc1Col = colCT1
                areaCtc2Col = colCT2
            End If
            AddTwoCollection(areaQlFlCol, areaGlCol, areaQlFlGlCol)
            ' Ring beams, inclined beams, lintels and CT2 combined into one collection for
            ' CalcSubLTJ in the rectangular branch.
            AddTwoCollection(areaQlFlGlCol, areaCtc2Col, areaJtAddAreaQlAreaFlAreaGlAreaCol)

            If arrRule.Contains(MemoryProperDataClass.GetTwoDtDoorHoleWindowsMLCWall) Then
                ' Door, window and opening elements, used by both branches; the flag also switches
                ' on the caller-supplied opening deduction.
                areaMCDCol = colMCD
                isCalcMJTQK = True
            End If

            If arrRule.Contains(MemoryProperDataClass.GetJbqXiantXingKong) Then
                isXiangJiaoQiLiangKong = True
            End If

        End If

        '如果是矩形墙
        If isRectWall Then
            Dim colBoardCol As Microsoft.VisualBasic.Collection = Nothing
            Dim itemCt As Double = 0
            Dim otherArrList As CadLib.GraphicsBlock() = Nothing
            Dim subCol As Microsoft.VisualBasic.Collection = Nothing
            '梁板列表
            Dim girderFloorcol As Microsoft.VisualBasic.Collection = GetWallSideObj(curEle, False)
            Dim sumHoleColl As New Microsoft.VisualBasic.Collection
            Dim leftSide As CadLib.GraphicsBlock = Nothing, rightSide As CadLib.GraphicsBlock = Nothing
            Dim extendThinckness As Double = 0
            GetNotParallelEdges(curEle, False)
            ' Return values are not used in area mode. CalcSubLen fills sumHoleColl and
            ' CalcPoleLen fills subCol, and these two are merged into colBoardCol before the
            ' height and strip calculations.
            CalcSubLen(areaTwallQwallSumCol, CurGraphy, otherArrList, extendThinckness, sumHoleColl)
            CalcPoleLen(areaKpoleQpolGpleSumCol, CurGraphy, False, otherArrList, itemCt, subCol, ruleAreaWenKongJian)

            '梁板加减面积集合
            Dim bkeList As List(Of Integer) = Nothing

            Dim girderAreaFloorArea As Double
            Dim otherArea As Double
            '构件集合转化
            If girderFloorcol IsNot Nothing AndAlso girderFloorcol.Count = 2 Then
                leftSide = girderFloorcol(1)
                ' For a Revit Wall, a polyline side is replaced by the object returned from
                ' GetIntOutWallObj1 before side areas are measured; the right side gets the same
                ' treatment.
                If TypeOf leftSide Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then
                    leftSide = GetIntOutWallObj1(curEle, leftSide)
                End If
                Dim xuleft As Double = 0, dingGaoLeft As Double = 0, leftWallHoleArea As Double = 0
                Dim wqmleft As New Microsoft.VisualBasic.Collection
                ' The left and right calls share girderAreaFloorArea and otherArea, and only the
                ' values held after both calls enter the formula and the result.
                GetWQMAreaBoardAreaByEntity(curEle, leftSide, 1, areaKpoleQpolGpleSumCol, areaTwallQwallSumCol, Nothing, Nothing,
                                        Nothing, bkeList, girderAreaFloorArea, otherArea, xuleft,
                                        dingGaoLeft, leftWallHoleArea, ruleAreaWenKongJian, wqmleft)

            End If
            If girderFloorcol IsNot Nothing AndAlso girderFloorcol.Count = 2 Then
                rightSide = girderFloorcol(2)
                If TypeOf rightSide Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then
                    rightSide = GetIntOutWallObj1(curEle, rightSide)
                End If
                Dim xuRight As Double = 0, dingGaoRight As Double = 0, rightWallHoleArea As Double = 0
                Dim wqmright As New Microsoft.VisualBasic.Collection
                GetWQMAreaBoardAreaByEntity(curEle, rightSide, 1, areaKpoleQpolGpleSumCol, areaTwallQwallSumCol, Nothing, Nothing,
                                       Nothing, bkeList, girderAreaFloorArea, otherArea, xuRight, dingGaoRight, rightWallHoleArea, ruleAreaWenKongJian, wqmright)
            End If
            ' colBoardCol carries the pole and wall side data into
            ' GetWallOverGirderBoardPlyByEntity and CalcSubLTJ.
            AddTwoCollection(subCol, sumHoleColl, colBoardCol)

            Dim bkSumCol As Microsoft.VisualBasic.Collection = Nothing
            Dim tempFlag As Boolean

            ' Example: with height 3000 and a returned height of 200, the net height used in the
            ' result is 2.8.
            intWallHeight = GetWallOverGirderBoardPlyByEntity(curEle, isXiangJiaoQiLiangKong, False, 1, tempFlag, areaGirderCol,
                                                           areaFloorCol, colBoardCol, bkSumCol, ruleAreaWenKongJian, pendQfgctFormula)

            Dim tqlLens As Integer() = Nothing
            Dim qlLens As Integer() = Nothing
            Dim floorLens As Integer() = Nothing
            Dim mlcLens As Integer() = Nothing
            Dim tqlNums As Integer() = Nothing
            Dim qlNums As Integer() = Nothing
            Dim floorNums As Integer() = Nothing
            Dim mlcNums As Integer() = Nothing
            Dim tqlWidths As Integer() = Nothing
            Dim qlWidths As Integer() = Nothing
            Dim floorWidths As Integer() = Nothing
            Dim mlcWidths As Integer() = Nothing
            Dim tqlAreas As Double() = Nothing
            Dim qlAreas As Double() = Nothing
            Dim floorAreas As Double() = Nothing
            Dim mlcAreas As Double() = Nothing
            Dim qfgctAreas As Double() = Nothing

            ' Fills four parallel array groups (tql, ql, floor, mlc). Within each group the length
            ' and width arrays have matching indices, and every pair is subtracted below as
            ' length*width.
            CalcSubLTJ(areaJtAddAreaQlAreaFlAreaGlAreaCol, areaMCDCol, areaGirderCol,
                       tqlLens, tqlNums, tqlWidths, tqlAreas,
                       qlLens, qlNums, qlWidths, qlAreas,
                       floorLens, floorNums, floorWidths, floorAreas,
                       mlcLens, mlcNums, mlcWidths, mlcAreas, qfgctAreas, colBoardCol, False)
            Dim tqlIntArea As Double = 0
            Dim qlIntArea As Double = 0
            Dim floorIntArea As Double = 0
            Dim mlcIntArea As Double = 0
            Dim subCount As Integer = 0
            ' Called once per group with the same area arrays; each call fills its own int-area
            ' total and updates the shared subCount.
            ReturnSubQFGCtFormula(tqlLens, tqlNums, tqlWidths, tqlAreas, qlAreas, floorAreas, mlcAreas, qfgctAreas, tqlIntArea, subCount)
            ReturnSubQFGCtFormula(qlLens, qlNums, qlWidths, tqlAreas, qlAreas, floorAreas, mlcAreas, qfgctAreas, qlIntArea, subCount)
            ReturnSubQFGCtFormula(floorLens, floorNums, floorWidths, tqlAreas, qlAreas, floorAreas, mlcAreas, qfgctAreas, floorIntArea, subCount)
            ReturnSubQFGCtFormula(mlcLens, mlcNums, mlcWidths, tqlAreas, qlAreas, floorAreas, mlcAreas, qfgctAreas, mlcIntArea, subCount)
            ' Only here are the caller's opening area and texts taken up; without the rule they
            ' stay 0 and empty.
            If isCalcMJTQK Then
                subAreaValue = subArea
                cDoor = doorFormula
                cHole = holeFormula
                cWindows = windowsFormula
                cMlc = mlcFormula
            End If

            ' The formula lists the door, mlc, hole and window texts as separate terms, but the
            ' result subtracts them as the single subAreaValue. Example: wallLen 6000, height
            ' 3000, intWallHeight 200, subArea 2,000,000 and no side areas give 6*(3-0.2)-2 = 14.8
            ' added to the result.
            calcResult.formula = calcResult.formula & "(" & CTDbl(wallLen / 1000) & "*" & CTDbl(height / 1000) &
                        pendQfgctFormula & "-" & cDoor & "-" & cMlc & "-" & CTDbl(otherArea / 1000 / 1000) &
                        "-" & CTDbl(girderAreaFloorArea / 1000 / 1000) & "-" & cHole & "-" & cWindows & ")"
            calcResult.result = calcResult.result + (wallLen / 1000 * (height / 1000 - intWallHeight / 1000) -
                                                     subAreaValue / 1000 / 1000 - girderAreaFloorArea / 1000 / 1000 - otherArea / 1000 / 1000)

            ' Each strip subtracts length*width/1e6 and appends "(l*w)+". The trailing "+" is then
            ' cut off and the sum closed. Example: lengths {2000}, widths {240} append
            ' "-算术和((2*0.24))" and subtract 0.48.
            If tqlLens IsNot Nothing AndAlso tqlLens.Length > 0 Then
                calcResult.formula = calcResult.formula & "-算术和("
                For titc As Integer = 0 To tqlLens.Length - 1
                    calcResult.formula = calcResult.formula &
                                         "(" & CTDbl(tqlLens(titc) / 1000) & "*" &
                                         CTDbl(tqlWidths(titc) / 1000) & ")+"
                    calcResult.result = calcResult.result - tqlLens(titc) * tqlWidths(titc) / 1000 / 1000
                Next
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula = calcResult.formula & ")"
            End If

            ' Same pattern for the ql strips: each length*width pair is deducted and listed inside
            ' 算术和.
            If qlLens IsNot Nothing AndAlso qlLens.Length > 0 Then
                calcResult.formula = calcResult.formula & "-算术和("
                For titc As Integer = 0 To qlLens.Length - 1
                    calcResult.formula = calcResult.formula &
                                         "(" & CTDbl(qlLens(titc) / 1000) & "*" &
                                         CTDbl(qlWidths(titc) / 1000) & ")+"
                    calcResult.result = calcResult.result - qlLens(titc) * qlWidths(titc) / 1000 / 1000
                Next
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula = calcResult.formula & ")"
            End If

            ' Same pattern for the floor strips.
            If floorLens IsNot Nothing AndAlso floorLens.Length > 0 Then
                calcResult.formula = calcResult.formula & "-算术和("
                For titc As Integer = 0 To floorLens.Length - 1
                    calcResult.formula = calcResult.formula &
                                         "(" & CTDbl(floorLens(titc) / 1000) & "*" &
                                         CTDbl(floorWidths(titc) / 1000) & ")+"
                    calcResult.result = calcResult.result - floorLens(titc) * floorWidths(titc) / 1000 / 1000
                Next
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula = calcResult.formula & ")"
            End If

            ' Same pattern for the mlc strips. The floor and mlc groups are subtracted after the
            ' three-term opening deduction above.
            If mlcLens IsNot Nothing AndAlso mlcLens.Length > 0 Then
                calcResult.formula = calcResult.formula & "-算术和("
                For titc As Integer = 0 To mlcLens.Length - 1
                    calcResult.formula = calcResult.formula & "(" & CTDbl(mlcLens(titc) / 1000) & "*" &
                                         CTDbl(mlcWidths(titc) / 1000) & ")+"
                    calcResult.result = calcResult.result - mlcLens(titc) * mlcWidths(titc) / 1000 / 1000
                Next
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula = calcResult.formula & ")"
            End If
        Else
            '获取图形的实体
            Dim intersectSolidzzz As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine))
            If intersectSolidzzz Is Nothing Then
                intersectSolidzzz = CalcGeometry3D.GetSolid(curEle, Autodesk.Revit.DB.ViewDetailLevel.Medium)
            End If

            Dim thinckness As Integer = 0
            Dim sumDoorPoleArea As Double = 0
            Dim sumTwallArea As Double = 0
            Dim sumQwallArea As Double = 0
            Dim sumColumnArea As Double = 0
            Dim sumQlFloarArea As Double = 0
            Dim sumFlFloarArea As Double = 0
            Dim sumGlFloarArea As Double = 0
            Dim sumFloarLoarArea As Double = 0
            ' The nine totals passed here are the values subtracted below. The rule-selected
            ' collections go in separately rather than as the merged wall total used by the
            ' rectangular branch.
            GetJBQIntersectArea(intersectSolidzzz, Faces, areaKpoleQpolGpleSumCol, areaTwallCol, areaGirderCol,
                                areaFloorCol, areaQwallCol, areaJbqCol, areaQlFlGlCol, areaCtc1Col, areaMCDCol, thinckness,
                                sumDoorPoleArea, sumTwallArea, sumQwallArea, sumColumnArea, sumQlFloarArea, sumFlFloarArea, sumGlFloarArea, sumFloarLoarArea, ruleAreaWenKongJian, countItem)

            ' A positive class-level polygonWallArea is taken as is. Otherwise the first face's
            ' area is converted from square feet (Revit's internal unit) by 0.3048², e.g. 100 ft²
            ' gives 9.290304.
            If polygonWallArea > 0 Then
                calcResult.formula = "" & CTDbl(polygonWallArea)
                calcResult.result = polygonWallArea
            Else
                Dim zhouChangArea As Double = Faces(0).Area * 0.3048 * 0.3048
                calcResult.formula = "" & CTDbl(zhouChangArea)
                calcResult.result = zhouChangArea
            End If

            ' Each total appears as its own term after dividing by 1e6, so a zero total still
            ' shows as a "-0"-style term in the text.
            calcResult.formula = calcResult.formula _
                                  & "-" & CTDbl(thinckness / 1000 / 1000) _
                                  & "-" & CTDbl(sumDoorPoleArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumTwallArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumQwallArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumColumnArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumQlFloarArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumFlFloarArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumGlFloarArea / 1000 / 1000) _
                                  & "-" & CTDbl(sumFloarLoarArea / 1000 / 1000)
            ' Subtracts the same nine totals from the base area set just above; unlike the
            ' rectangular branch, earlier content of calcResult has already been replaced.
            calcResult.result = calcResult.result - (thinckness + sumDoorPoleArea + sumTwallArea + sumQwallArea + sumColumnArea + sumQlFloarArea + sumFlFloarArea + sumGlFloarArea + sumFloarLoarArea) / 1000 / 1000
        End If
        ' Uses the element itself as the reference, whereas the length method passes its location
        ' curve.
        GetDedectionsCheckContent(curEle, ruleAreaWenKongJian, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Length mode: only pole and wall collections affect the result. A non-rectangular wall gets
    ''' its full length with no deductions, and in both cases the formula and result are
    ''' overwritten.
    ''' </summary>
    Private Sub CalcJbqLen(wallLen As Double, arrRule As ArrayList, colCT1 As Microsoft.VisualBasic.Collection, colCT2 As Microsoft.VisualBasic.Collection, ByRef calcResult As CalcResult,
                           countItem As String)
        ' Filled by CalcPoleLen and CalcSubLen in the rectangular branch and read by
        ' GetDedectionsCheckContent at the end.
        Dim ruleAreaWenKongJian As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection '按规面积结果集合
        Dim poleLen, subLen As Double

        Dim areaKpoleCol As Microsoft.VisualBasic.Collection = Nothing '柱列表
        Dim areaQpoleCol As Microsoft.VisualBasic.Collection = Nothing 'Qpole列表
        Dim areaKpoleQpolCol As Microsoft.VisualBasic.Collection = Nothing
        Dim areaGpoleCol As Microsoft.VisualBasic.Collection = Nothing '构造柱
        Dim areaKpoleQpolGpleSumCol As Microsoft.VisualBasic.Collection = Nothing

        Dim areaTwallCol As Microsoft.VisualBasic.Collection = Nothing  '剪力墙列表
        Dim areaQwallCol As Microsoft.VisualBasic.Collection = Nothing  '人防墙
        Dim areaTwallQwallSumCol As Microsoft.VisualBasic.Collection = Nothing

        Dim areaQlCol As Microsoft.VisualBasic.Collection = Nothing '圈梁
        Dim areaFlCol As Microsoft.VisualBasic.Collection = Nothing '斜梁
        Dim areaGlCol As Microsoft.VisualBasic.Collection = Nothing '过梁
        Dim areaQlFlCol As Microsoft.VisualBasic.Collection = Nothing
        Dim areaJtAddAreaQlAreaFlAreaGlAreaCol As Microsoft.VisualBasic.Collection = Nothing

        '按照地上计算规则获取相应扣减的构件集合
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱类构件  则将所有柱放在一个集合里
            If arrRule.Contains(MemoryProperDataClass.GetPole) Then

                areaKpoleCol = colKPole
            End If

            If arrRule.Contains(MemoryProperDataClass.GetQPole) Then
                areaQpoleCol = colQPole
            End If
            If arrRule.Contains(MemoryProperDataClass.GetGou3Pole) Then
                areaGpoleCol = colGPole
            End If
            ' Same chained merge as in area mode, giving one pole collection for CalcPoleLen.
            AddTwoCollection(areaKpoleCol, areaQpoleCol, areaKpoleQpolCol)
            AddTwoCollection(areaKpoleQpolCol, areaGpoleCol, areaKpoleQpolGpleSumCol)

            '如果规则中有墙类构件  则将墙全部放到一个集合中
            If arrRule.Contains(MemoryProperDataClass.GetTwoDtWall) Then
                areaTwallCol = colTwall
            End If
            If arrRule.Contains(MemoryProperDataClass.GetQwall) Then
                areaQwallCol = colQwall
            End If

            ' Wall total for CalcSubLen. Unlike area mode, the JBQ collection is not added here.
            AddTwoCollection(areaTwallCol, areaQwallCol, areaTwallQwallSumCol)

            '如果规则中有梁 板类构件
            arrRule.Contains(MemoryProperDataClass.GetGirder)
            arrRule.Contains(MemoryProperDataClass.GetFloor)

            If arrRule.Contains(MemoryProperDataClass.GetQL) Then
                areaQlCol = colQL
            End If
            If arrRule.Contains(MemoryProperDataClass.GetFL) Then
                areaFlCol = colFL
            End If
            AddTwoCollection(areaQlCol, areaFlCol, areaQlFlCol)
            If arrRule.Contains(MemoryProperDataClass.GetGL) Then
                areaGlCol = colGL
            End If
            ' Ring beam, inclined beam and lintel collections merged as in area mode.
            AddTwoCollection(areaQlFlCol, areaGlCol, areaJtAddAreaQlAreaFlAreaGlAreaCol)
            '大于指定厚度的栏板  和  女儿墙
            arrRule.Contains(MemoryProperDataClass.GetCt)
            arrRule.Contains(MemoryProperDataClass.GetTwoDtDoorHoleWindowsMLCWall)
        End If

        ' Non-rectangular wall: the full length, e.g. 6000 gives formula and result 6.
        If Not isRectWall Then
            calcResult.formula = "" & CTDbl(wallLen / 1000)
            calcResult.result = wallLen / 1000
        Else
            Dim itemCt As Double = 0
            Dim otherArrList As CadLib.GraphicsBlock() = Nothing
            Dim subCol As Microsoft.VisualBasic.Collection = Nothing
            Dim bkeList As New List(Of Integer)
            ' Here the pole length is computed before the wall length, and both return values are
            ' used. Example: wallLen 6000, subLen 400 and poleLen 500 give "6-0.4-0.5" and 5.1.
            poleLen = CalcPoleLen(areaKpoleQpolGpleSumCol, CurGraphy, False, otherArrList, itemCt, subCol, ruleAreaWenKongJian)
            Dim sumHoleColl As Microsoft.VisualBasic.Collection = Nothing
            ' A CalcSubLen form that takes ruleAreaWenKongJian and no thickness argument, unlike
            ' the call in area mode.
            subLen = CalcSubLen(areaTwallQwallSumCol, CurGraphy, otherArrList, sumHoleColl, ruleAreaWenKongJian)
            calcResult.formula = "" & CTDbl(wallLen / 1000) & "-" & CTDbl(subLen / 1000) & "-" & CTDbl(poleLen / 1000)
            calcResult.result = (wallLen - subLen - poleLen) / 1000
        End If
        ' If the element has a location, it must be a LocationCurve; CType throws
        ' InvalidCastException for any other kind. With no location, an empty list is passed on.
        Dim ls As List(Of Autodesk.Revit.DB.Curve) = New List(Of Autodesk.Revit.DB.Curve)
        If curEle.Location IsNot Nothing Then
            ls.Add(CType(curEle.Location, Autodesk.Revit.DB.LocationCurve).Curve)
        End If
        ' Deduction records are reported against the wall's location curve rather than the
        ' element, as the length counterpart of the area report.
        GetDedectionsCheckContent(ls, ruleAreaWenKongJian, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
