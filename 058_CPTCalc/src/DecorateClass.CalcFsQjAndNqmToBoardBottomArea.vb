' Computes decoration quantities for the partial DecorateClass: one routine sums floor-side strip
' areas from per-segment parameters, and the other derives the net area of an inner wall face
' below the boards. Both first turn the rule codes in arrRule into flags and optional collections,
' then read geometry values in millimetres and divide by 1000 or 1000·1000 to report metres and
' square metres. Element ids met along the way are gathered into a keyed Collection and passed to
' GetDedectionsCheckContent last, together with calcResult. Both also read class-level state such
' as curEle, CurGraphy and the component collections.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    #Region "变量"

    '依附构件


    #End Region


    #Region "构件算量"

    ''' <summary>
    ''' Accumulates the strip area of each kept segment into calcResult by appending to its formula
    ''' and adding to its result, so whatever the caller already placed there is kept and extended.
    ''' When qjParam is Nothing or empty, nothing is computed and neither check-content call runs.
    ''' </summary>
    Private Sub CalcFsQjArea(ByVal ldmHole As Collection, qjParam As Collection, ByVal colMaxQJ As Collection, ByVal xs As Double,
                    ByVal arrRule As ArrayList, ByVal FSHeightCondition As Double, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim KneedSideOnFace As Boolean = False '向内洞口是否要侧面
        Dim McdSideOnFace As Boolean = False '门窗洞是否要侧面
        Dim colColumn As Collection = Nothing
        Dim colQPoleA As Collection = Nothing
        Dim colKQPoleA As Collection = Nothing 'KPole和QPole
        Dim colGPoleA As Collection = Nothing
        Dim colPoleA As Collection = Nothing
        Dim colTwallA As Collection = Nothing
        Dim colQwallA As Collection = Nothing
        Dim colTotalWallA As Collection = Nothing
        Dim isChecked3D As Boolean = False '是否勾选3D编号
        Dim col3DChecked As New Collection
        ' Each rule code only switches a flag or picks a class collection. With arrRule Nothing or
        ' empty, all flags stay False and every kept segment counts as its bare length times its
        ' height.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '构件类型：砖墙、混凝土墙
            If arrRule.Contains("INT") Then
                '暗柱
                colColumn = colKPole
            End If
            If arrRule.Contains("FRM") Then
                '框柱
                colQPoleA = colQPole
            End If
            If arrRule.Contains("GZ") Then
                colGPoleA = colGPole
            End If
            AddTwoCollection(colColumn, colQPoleA, colKQPoleA)
            AddTwoCollection(colKQPoleA, colGPoleA, colPoleA)
            If arrRule.Contains("QIQ") Then
                '砖墙、混凝土墙 
                colTwallA = colTwall
            End If
            If arrRule.Contains("QQ") Then
                colQwallA = colQwall
            End If
            AddTwoCollection(colTwallA, colQwallA, colTotalWallA)
            If arrRule.Contains("MCD") Then
                McdSideOnFace = True
            End If
            If arrRule.Contains("KSIDE") Then
                KneedSideOnFace = True
            End If
            If arrRule.Contains("NQMBB") Then
                isChecked3D = True
            End If
        End If
        If qjParam IsNot Nothing AndAlso qjParam.Count > 0 Then
            For Each qjcs As LDMQJParam In qjParam
                '对于楼地面而言，柱高是影响面层的关键，而墙高不影响面层
                If countItem = "NNJ" OrElse countItem = "WNJ" Then
                    If qjcs.height > FSHeightCondition * 1000 Then
                        Continue For
                    End If
                Else
                    If qjcs.height <= FSHeightCondition * 1000 Then
                        Continue For
                    End If
                End If
                Dim kneedSideLen As Double = 0
                If KneedSideOnFace = True Then
                    kneedSideLen = qjcs.columnSideLen
                    For Each d As Integer In qjcs.colPole3DCheckId
                        ' Collection.Add throws on a repeated key, so an id is added only when its
                        ' string key is not already present. An id shared by several segments
                        ' therefore appears once.
                        If Not col3DChecked.Contains(CStr(d)) Then
                            col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                        End If
                    Next
                End If
                Dim mcdLen As Double = 0
                Dim mcdArea As Double = 0
                If McdSideOnFace = True Then
                    mcdLen = qjcs.mcdLen
                    mcdArea = qjcs.mcdArea
                    For Each d As Integer In qjcs.colMCD3DCheckId
                        If Not col3DChecked.Contains(CStr(d)) Then
                            col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                        End If
                    Next
                End If
                Dim Mcd3DSide As String = ""
                Dim mcdSideAvgArea As Double = 0
                ' With NQMBB, the side formula text and side area come from the segment. That area
                ' is added to the result without the 1000·1000 division applied to the other
                ' terms.
                If isChecked3D Then
                    Mcd3DSide = qjcs.mcdSideFormula
                    mcdSideAvgArea = qjcs.mcdSideArea
                End If
                ' Every entry starts its text with "+" and brackets its length sum, so each
                ' entry reads as added. A trailing "-" is still trimmed after the loop.
                calcResult.formula += "+(" & CTDbl(qjcs.len / 1000) & "+" & CTDbl(kneedSideLen / 1000) & "-" & CTDbl(mcdLen / 1000) & ")*" & CTDbl(qjcs.height / 1000) & "+" & Mcd3DSide & "-" & CTDbl(mcdArea / 1000 / 1000)
                ' Example: length 3000, kneed side 200, opening length 900, height 250 and no
                ' opening area give (3000+200-900)*250/1000000 = 0.575.
                calcResult.result += ((qjcs.len + kneedSideLen - mcdLen) * qjcs.height / 1000 / 1000 - mcdArea / 1000 / 1000 + mcdSideAvgArea)
            Next
            If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 Then
                If calcResult.formula.EndsWith("-") Then
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
                ' The coefficient wraps the whole accumulated formula and result, including
                ' anything present before this call. It is skipped when within 0.00001 of 1; xs
                ' 1.05 turns 0.575 into 0.60375.
                If Math.Abs(xs - 1.0) > 0.00001 Then
                    calcResult.formula = "(" & calcResult.formula & ")x" & CTDbl(xs)
                    calcResult.result = calcResult.result * xs
                End If
            End If
            ' The ids gathered from the KSIDE and MCD segment lists drive the deduction check
            ' text, and then colMaxQJ supplies the side-face check text.
            GetDedectionsCheckContent(curEle, col3DChecked, MemoryProperDataClass.CurType, countItem, calcResult)
            GetSideFaceCheckContent(colMaxQJ, calcResult)
        End If
    End Sub


    '计算内墙面单张侧边净面积（墙板下表面），洞口内墙板上表面实算，大于洞口未侧边
    Private Sub CalcNqmToBoardBottomArea(ByVal decSolid As Solid, ByVal face As Face, ByVal IntOutParam As Collection, ByVal wlist As List(Of Wall),
    ByVal len As Double, ByVal WallHeight As Double, ByVal polygonNQMArea As Double, ByVal isRect As Boolean,
    ByVal arrRule As ArrayList, colCrossQQ As Collection, colCrossTJX As Collection, PolePartLen As Double, boardPly As Double,
    girderArea As Double, girderOutFormula As String, stairArea As Double, DoorArea As Double, DoorAreaFormula As String,
      baywindowsArea As Double, baywindowsFormula As String, QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Unlike the strip routine, this one overwrites calcResult's formula and result. A
        ' non-rectangular face starts from polygonNQMArea and subtracts the totals reported by
        ' GetDECSubArea. A rectangular face uses (len + side part) times a height reduced by the
        ' board or girder thickness, minus the opening, inward-recess and door/window side areas,
        ' converted to square metres.
        Dim SidePartLen As Double = 0 '侧边宽
        Dim SideOnFace As Boolean = False '柱是否要侧边
        Dim boardPlyLen As Double = 0 '板厚
        Dim boardPlyArea As Double = 0 '水平板侧边面积
        Dim boardPlyAreaFormula As String = String.Empty
        Dim McdSideOnFace As Boolean = False '门窗洞是否要侧边
        Dim QQSideOnFace As Boolean = False
        Dim TjxSideOnFace As Boolean = False
        Dim colColumn As Collection = Nothing
        Dim colMcdA As Collection = Nothing
        Dim colGirderA As Collection = Nothing
        Dim colQQA As Collection = Nothing
        Dim colTjxA As Collection = Nothing
        Dim colStairA As Collection = Nothing
        Dim girderSideOnFace As Boolean = False
        Dim girderSideArea As Double = 0
        Dim girderSideAreaFormula As String = String.Empty
        Dim isCheck3D As Boolean = False '上下板面积是否重算
        Dim col3DChecked As New Collection

        ' Each rule chooses which neighbour collections are passed on and which parameters are
        ' used, and each enabled rule also records the ids from the matching QM3DCheckIdClass
        ' list. GIRDER appears in two checks: it enables the girder side and also adds girderArea
        ' back into the rectangular result.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("KSIDE") Then
                SidePartLen = PolePartLen
                SideOnFace = True
                For Each d As Integer In QM3DCheckIdClass.colPoleSide
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("NQMQB") OrElse arrRule.Contains("NQMXB") Then
                '水平板
                boardPlyLen = boardPly
                For Each d As Integer In QM3DCheckIdClass.colBoard
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
                ' Floors go into the slot that GetDECSubArea takes after the girders, and only
                ' when a board rule is set.
                colColumn = colFloor
            End If
            If arrRule.Contains("MCD") Then
                ' Door and bay-window areas are combined into one term that is subtracted from the
                ' rectangular result; their formula texts are simply joined.
                boardPlyArea = DoorArea + baywindowsArea
                boardPlyAreaFormula = DoorAreaFormula + baywindowsFormula
                McdSideOnFace = True
                For Each d As Integer In QM3DCheckIdClass.colMCD
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
                colMcdA = colMCD
            End If
            If arrRule.Contains("QIGIRDER") OrElse arrRule.Contains("GIRDER") Then
                '梁
                girderSideOnFace = True
                For Each d As Integer In QM3DCheckIdClass.colgirder
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
                colGirderA = colGirder
            End If
            If arrRule.Contains("QIQJK") Then
                colQQA = colCrossQQ
                QQSideOnFace = True
                For Each d As Integer In QM3DCheckIdClass.colQQ
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("QILT") Then
                For Each d As Integer In QM3DCheckIdClass.colLT
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
                colStairA = colStair
            End If
            If arrRule.Contains("QJK") Then
                colTjxA = colCrossTJX
                TjxSideOnFace = True
                For Each d As Integer In QM3DCheckIdClass.colTJX
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("GIRDER") Then
                '梁的面积
                girderSideArea = girderArea
                girderSideAreaFormula = girderOutFormula
                For Each d As Integer In QM3DCheckIdClass.colgirder
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("NQMBB") Then
                isCheck3D = True
                For Each d As Integer In QM3DCheckIdClass.colgirder
                    If Not col3DChecked.Contains(CStr(d)) Then
                        col3DChecked.Add(d, d.ToString(), Nothing, Nothing)
                    End If
                Next
                colGirderA = colGirder
            End If
        End If

        '针对燕翅墙上下表面背面执行实算工程量，或者向内剔墙就按照内墙面单张上表面扣除，需要区分是不是要求上下表面扣除
        Dim boardBottomSideArea As Double = 0
        Dim girderBoardPly As Double = 0
        Dim girderCheckArea As Double = 0
        Dim girderCheck3D As Boolean = False
        ' The average girder/board thickness is taken only when girder sides or NQMBB are enabled.
        ' It uses the first wall as the host element, or Nothing when wlist is empty. A non-zero
        ' result later replaces boardPlyLen as the height reduction.
        If isCheck3D OrElse girderSideOnFace Then
            Dim card As Element = Nothing
            If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
                card = wlist(0)
            End If
            girderBoardPly = GetDecorateAverGirderBoardPly(card, CurGraphy, colGirder, isCheck3D, girderSideOnFace, colFloor, Nothing, Nothing, lineDecoUpHeight, lineDecoDownHeight, col3DChecked, girderCheck3D, girderCheckArea)
        End If
        Dim kneedSideArea As Double = 0 '向内剔洞侧面面积
        Dim mcdSideArea As Double = 0
        '先计算向内洞口的扣除（燕翅墙可能洞口在正面，从而影响上下面的工程量）
        If QQSideOnFace OrElse TjxSideOnFace Then
            Dim colQQParamTJX As Collection = Nothing
            Dim colTjxParamTJX As Collection = Nothing
            ' IntOutParam is read as records of 17 items, so i takes 1, 18, 35 and so on. Item
            ' i+14 holds the inward-recess (QQ) parameters and item i+15 the TJX parameters; each
            ' is read as depth at 1, deduction area at 3 and average length at 4.
            For i = 1 To IntOutParam.Count Step 17
                Dim ColQQDedAreaA As Integer = 0
                Dim colTjxDedAreaA As Integer = 0
                Dim colQQAvgLenA As Double = 0
                Dim colTjxAvgLenA As Double = 0
                '如果有向内剔的洞口
                If QQSideOnFace Then
                    colQQParamTJX = IntOutParam(i + 14)
                    If colQQParamTJX IsNot Nothing AndAlso colQQParamTJX.Count <> 0 Then
                        Dim QQInPolar As Double = colQQParamTJX.Item(1)
                        Dim QQPartLenA As Double = 0
                        Dim QQDedAreaA As Double = 0
                        colQQAvgLenA = colQQParamTJX.Item(4)
                        If SideOnFace Then
                            QQPartLenA = SidePartLen
                        End If
                        If McdSideOnFace Then
                            QQDedAreaA = colQQParamTJX.Item(3)
                        End If
                        ' The accumulator is an Integer, so the Double area is rounded to a whole
                        ' number when stored. Example: depth 120, side part 0, average length 2800
                        ' and no deduction give 336000, which is 0.336 after the final 1000·1000
                        ' division.
                        ColQQDedAreaA += (QQInPolar + QQPartLenA) * colQQAvgLenA - QQDedAreaA '向内剔与墙之间的面积
                    End If
                End If
                If TjxSideOnFace Then
                    colTjxParamTJX = IntOutParam(i + 15)
                    If colTjxParamTJX IsNot Nothing AndAlso colTjxParamTJX.Count <> 0 Then
                        Dim tjxInpolar As Double = colTjxParamTJX.Item(1)
                        Dim tjxPartLen As Double = 0
                        Dim tjxDedArea As Double = 0
                        colTjxAvgLenA = colTjxParamTJX.Item(4)
                        If SideOnFace Then
                            tjxPartLen = SidePartLen
                        End If
                        If McdSideOnFace Then
                            tjxDedArea = colTjxParamTJX.Item(3)
                        End If
                        colTjxDedAreaA += (tjxInpolar + tjxPartLen) * colTjxAvgLenA - tjxDedArea '向内跨度与墙之间的面积
                    End If
                End If

                ' Both stair deductions use colStairA, which stays Nothing unless QILT is set.
                ' When QQ or TJX is disabled, its average length stays 0 for this call.
                Dim QQStairArea As Double = GetTJQOrQQDedStairArea(face, decSolid, colQQAvgLenA, colStairA)
                Dim TjxStairArea As Double = GetTJQOrQQDedStairArea(face, decSolid, colTjxAvgLenA, colStairA)
                colTjxDedAreaA -= TjxStairArea
                ' A record adds to kneedSideArea only when its QQ part, after its stair
                ' deduction, exceeds its TJX part,
                ' so a negative difference contributes nothing. The TJX part, after the stair
                ' deduction, is always added to mcdSideArea.
                If ColQQDedAreaA - QQStairArea - colTjxDedAreaA > 0 Then
                    kneedSideArea += ColQQDedAreaA - QQStairArea - colTjxDedAreaA
                End If
                mcdSideArea += colTjxDedAreaA
            Next
        End If
        Dim holeArea As Double = 0
        Dim boardDedArea As Double = 0
        Dim decoUpDedFloor As Double = 0
        Dim decoUpDedGirder As Double = 0
        Dim decoUpDedSUb As Double = 0
        Dim girderInBoardSide As Double = 0
        Dim poleUpFaceArea As Double = 0
        ' The collection is replaced here, so the ids recorded by the rule checks above were only
        ' seen by GetDecorateAverGirderBoardPly. The final check content uses only what
        ' GetDECSubArea adds.
        col3DChecked = New Collection
        ' The deduction totals passed here start at 0 and are the values subtracted in both
        ' branches below. Which neighbour collections are non-Nothing follows from the rules
        ' above.
        GetDECSubArea(curEle, decSolid, CurGraphy, girderSideOnFace, isCheck3D, face, Nothing, colGirderA, colColumn, colMcdA, colQQA, colTjxA, colStairA, 0, girderInBoardSide, boardDedArea, decoUpDedFloor, decoUpDedGirder, decoUpDedSUb, poleUpFaceArea, col3DChecked)
        If isRect = False Then
            calcResult.formula = "（笔直长+非矩形长）顶面面积" & CTDbl(polygonNQMArea) & "-孔洞面积" & CTDbl(holeArea) &
                "-水平板" & CTDbl(boardDedArea) &
                "-板内面积" & CTDbl(decoUpDedFloor) & "-板上梁内面积" & CTDbl(decoUpDedGirder) & "-洞口侧面积" &
                CTDbl(decoUpDedSUb) & "板内梁侧面" & CTDbl(girderInBoardSide) & "+板内剔洞板顶面板厚" &
                CTDbl(poleUpFaceArea) & "+" & CTDbl(SidePartLen * WallHeight / 1000 / 1000)
            ' polygonNQMArea and the GetDECSubArea totals enter unscaled, while the side part is
            ' converted from millimetres: a side of 200 and a wall height of 3000 add 0.6.
            calcResult.result = polygonNQMArea - holeArea - boardDedArea - decoUpDedFloor - decoUpDedGirder - decoUpDedSUb - girderInBoardSide - poleUpFaceArea + SidePartLen * WallHeight / 1000 / 1000
        Else
            ' A girder/board thickness beyond PRECISION takes over from boardPlyLen as the amount
            ' removed from the wall height.
            If Math.Abs(girderBoardPly - 0.0) > PRECISION Then
                calcResult.formula = "矩形（笔直+非矩形）" & CTDbl(len / 1000) & "+" & CTDbl(SidePartLen / 1000) & "x" & CTDbl(WallHeight / 1000) &
            "-顶面板偏移墙高乘板下偏移面积" & CTDbl(girderCheckArea / 1000) & "-板内偏移墙高内净面积" & CTDbl((girderBoardPly - girderCheckArea) / 1000) &
            "-板内刨除非矩形" & girderSideAreaFormula & boardPlyAreaFormula & "-向内剔面积" & CTDbl(kneedSideArea / 1000 / 1000) &
            "-门窗洞侧面积" & CTDbl(mcdSideArea / 1000 / 1000) & "x板中柱宽高侧面" & CTDbl(poleUpFaceArea)
                ' CLng rounds the length and the reduced height to whole numbers and multiplies
                ' them as Long before the other millimetre-squared terms are applied.
                calcResult.result = (CLng(len + SidePartLen) * CLng(WallHeight - girderBoardPly) - boardPlyArea - kneedSideArea - mcdSideArea + girderSideArea) / 1000 / 1000 - poleUpFaceArea

            Else
                calcResult.formula = "矩形（笔直+非矩形）" & CTDbl(len / 1000) & "+" & CTDbl(SidePartLen / 1000) & "x" & CTDbl(WallHeight / 1000) &
             "-板内偏移墙高内净面积" & CTDbl(boardPlyLen / 1000) & "-板内梁面积" & girderSideAreaFormula & boardPlyAreaFormula &
             "-向内剔洞面积" & CTDbl(kneedSideArea / 1000 / 1000) & "-门窗洞侧面积" & CTDbl(mcdSideArea / 1000 / 1000) &
             "-板下侧边面积" & CTDbl(boardBottomSideArea / 1000 / 1000) & "x板中柱宽高侧面" & CTDbl(poleUpFaceArea)
                ' Example: len 3600, side part 200, wall height 3000 and board thickness 120 give
                ' 3800*2880 = 10944000, which is 10.944 before the other areas and poleUpFaceArea
                ' are taken off.
                calcResult.result = (CLng(len + SidePartLen) * CLng(WallHeight - boardPlyLen) - boardPlyArea - kneedSideArea - mcdSideArea - boardBottomSideArea + girderSideArea) / 1000 / 1000 - poleUpFaceArea
            End If
        End If
        ' At this point calcResult holds only this face's formula and result, since both were
        ' assigned rather than appended above.
        GetDedectionsCheckContent(curEle, col3DChecked, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    #End Region


End Class
