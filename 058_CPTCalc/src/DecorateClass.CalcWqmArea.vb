' Computes the net decorated wall area of one face and writes a readable formula and a numeric
' result into calcResult. The rule strings in arrRule choose which kinds of intersecting members
' are deducted. For a rectangular room, GetWQMParam fills IntOutParam with 23-value records per
' wall; these are summed, gated by the rule flags, converted from millimetres to square metres and
' subtracted from perimeter times wall height. For any other room, GetWQMSubArea measures the
' intersected areas, which are subtracted from polygonWQMArea. Both paths pass the collected
' element ids to GetDedectionsCheckContent, and both read shared state such as CurGraphy, curEle
' and the class's member collections.
Imports Autodesk.Revit.DB
Imports ProjectXmlAndImge
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

#Region "货梯内装饰物材料"

    ''' <summary>
    ''' 获取货梯内装饰“墙面”
    ''' </summary>
    ''' <param name="decSolid">实体</param>
    ''' <param name="face">墙面</param>    
    ''' <param name="polygonWQMArea">墙面面积</param> 
    ''' <param name="wlist">临时墙集合(用于加心)</param> 
    ''' <param name="isRect">是否矩形房间</param> 
    ''' <param name="baywindowsArea">飘窗面积</param> 
    ''' <param name="baywindowsFormula">飘窗公式</param> 
    ''' <param name="DedMcmPRECISION">扣减精度</param> 
    ''' <param name="isQDorDE">1表示墙、顶立面、地面立面其中一个，0表示其他面（如候梯厅墙、前室墙等）</param>
    ''' <param name="QM3DCheckIdClass">默认普通分割实体不设置墙面开始点及墙高小于10cm时不能加入扣减</param>
    Private Sub CalcWqmArea(ByVal decSolid As Solid, ByVal face As Face,
                        ByVal polygonWQMArea As Double, ByVal wlist As List(Of Wall),
                        ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal baywindowsArea As Double,
                        ByVal baywindowsFormula As String,
                        ByVal colCrossQQ As Collection, ByVal colCrossTJX As Collection,
                        ByVal DedMcmPRECISION As Double, ByRef calcResult As CptLib.CalcResult,
                        ByRef IntOutParam As Collection, ByRef mlcParam As Collection,
                        ByRef dicMCDSideSubLen As Dictionary(Of Integer, Double),
                        ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                        ByVal countItem As String, ByVal isQDorDE As Boolean)
        '材料长
        Dim poleMcmLen As Double = 0
        '材料宽，柱子
        Dim poleMcmWidth As Double = 0
        '材料高
        Dim mcmHeight As Double = 0
        '材料个数
        Dim mcmCount As Double = 0
        ' Area accumulators for the rectangular path, held in square millimetres until the final
        ' formula divides each by 1000 twice.
        Dim ctArea As Double = 0
        Dim ktbArea As Double = 0
        Dim boardArea As Double = 0
        Dim girderArea As Double = 0
        Dim stepArea As Double = 0
        Dim rampwayArea As Double = 0
        Dim ypArea As Double = 0
        Dim tytgArea As Double = 0
        Dim yxArea As Double = 0
        Dim glArea As Double = 0

        '是否扣减结构梁立面
        Dim isGirder As Boolean = False
        '是否扣减抱框立面
        Dim isEmbrasure As Boolean = False
        '是否扣减结构楼板立面
        Dim isBoard As Boolean = False
        '是否墙垛
        Dim isMCD As Boolean = False
        '是否扣减与墙、垛相连的墙裙
        Dim isQQ As Boolean = False
        '是否扣减与墙、垛相连的踢脚线
        Dim isCrossTJX As Boolean = False
        '是否扣减与墙、垛相连的勒脚
        Dim isKTB As Boolean = False
        '是否扣减柱面
        Dim isPole As Boolean = False
        '是否扣减休息平台立面
        Dim isStep As Boolean = False
        '是否扣减坡道立面
        Dim isRampway As Boolean = False
        ' Accumulates slot i+22 of each IntOutParam record and counts only when the sLXYD rule set
        ' isYD.
        Dim ydArea As Double = 0
        '是否扣减雨蓬
        Dim isYD As Boolean = False
        '是否扣减台阶立面
        Dim isTYTG As Boolean = False
        '是否扣减雨篷立面
        Dim isYX As Boolean = False
        '是否扣减飘坡/飘拦板立面
        Dim isYP As Boolean = False
        '是否扣减墙垫
        Dim isCT As Boolean = False
        '是否扣减柜类
        Dim isGL As Boolean = False
        '是否扣减结构梁底面
        Dim isBottomGirder As Boolean = False

        ' Gathers the member collections that the selected rules allow; only the non-rectangular
        ' path reads it, through GetWQMSubArea.
        Dim decInter As decInterElem = New decInterElem
        ' Ids of deducted elements, keyed by their string form; the rectangular path fills it from
        ' QM3DCheckIdClass, and GetDedectionsCheckContent reads it at the end.
        Dim all_SubId As Collection = New Collection


        '获取所有相交的内装饰构件
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

            ' Each matching rule string switches on a deduction and, for most kinds, hands the
            ' matching collection to decInter; a null or empty arrRule leaves every flag False, so
            ' nothing is deducted later.
            If (arrRule.Contains(StringTable.sWQM_00)) Then
                isMCD = True
                decInter.ColInterMcd = Me.colMCD
            End If
            If (arrRule.Contains(StringTable.sLXQQ)) Then
                isQQ = True
                decInter.ColInterQQ = colCrossQQ
            End If
            ' The KTB, pole and bottom-girder rules set only their flag here and give decInter no
            ' collection.
            If (arrRule.Contains(StringTable.sWQM_03)) Then
                isKTB = True
            End If
            If (arrRule.Contains(StringTable.sWQM_07)) Then
                isPole = True
            End If

            ' A single rule, sWQM_01, enables both the beam and the embrasure deductions that
            ' GetWQMParam and GetWQMSubArea receive.
            If (arrRule.Contains(StringTable.sWQM_01)) Then
                isGirder = True
                isEmbrasure = True
                decInter.ColInterGirder = Me.colGirder
            End If

            ' Either of two rule strings enables the slab deduction.
            If (arrRule.Contains(StringTable.sWQM_02) OrElse arrRule.Contains(StringTable.sWQM_04)) Then
                isBoard = True
                decInter.ColInterBoard = Me.colFloor
            End If
            If (arrRule.Contains(StringTable.sTJB)) Then
                isStep = True
                decInter.ColInterStep = Me.colStep
            End If

            If (arrRule.Contains(StringTable.sPDB)) Then
                isRampway = True
                decInter.ColInterRampway = Me.colRampway
            End If
            If (arrRule.Contains(StringTable.sTYTG)) Then
                isTYTG = True
                decInter.ColInterTYTG = Me.colTYTG
            End If

            If (arrRule.Contains(StringTable.sYX)) Then
                isYX = True
                decInter.ColInterYX = Me.colYX
            End If
            If (arrRule.Contains(StringTable.sYTB)) Then
                isYP = True
                decInter.ColInterYP = Me.colYP
            End If
            If (arrRule.Contains(StringTable.sWDX)) Then
                isCT = True
                decInter.ColInterCT = Me.colCT
            End If
            If (arrRule.Contains(StringTable.sLXGL)) Then
                isGL = True
                decInter.ColInterGL = Me.colGL
            End If
            If (arrRule.Contains(StringTable.sLXTJX)) Then
                isCrossTJX = True
                decInter.ColInterTJX = colCrossTJX
            End If
            If (arrRule.Contains(StringTable.sCKB)) Then
                isBottomGirder = True
            End If
            If (arrRule.Contains(StringTable.sLXYD)) Then
                isYD = True
                decInter.ColInterYD = colYD
            End If


        End If

        ' Results of GetWQMParam; on the non-rectangular path they keep these initial values, so
        ' the formula text stays empty and the areas stay zero.
        Dim dedCount As Double = 0
        Dim decorateStrFormula As String = ""
        Dim decorateArea As Double = 0
        Dim ctFormula As String = ""
        Dim glFormula As String = ""
        Dim bottomHoleArea As Double = 0
        Dim bottomHoleFormula As String = ""

        ' Only a rectangular room takes the per-wall parameter path; for other rooms IntOutParam
        ' is not filled here.
        If (isRect = True) Then
#Region "生成洞扣减"
            Dim HoleCount As Double = 0
            Dim ydArrayPoint3 As Double = 0
            Dim dedFormula As String = ""

            ' Takes the deduction flags set above and writes its measurements back through the
            ' variables that follow them, chiefly the per-wall records appended to IntOutParam.
            GetWQMParam(wlist, face, decSolid, CurGraphy,
                        isEmbrasure, isGirder, isBoard,
                        isYP, isTYTG, isYX,
                        IntOutParam, HoleCount,
                        dedCount, decorateStrFormula, decorateArea,
                        ctFormula, glFormula,
                        dedFormula, ydArrayPoint3,
                        mlcParam, bottomHoleArea, bottomHoleFormula, dicMCDSideSubLen, QM3DCheckIdClass, CInt(isQDorDE))

            ' Second pass over the same rules, now after GetWQMParam, to copy the ids of each
            ' enabled kind from QM3DCheckIdClass into all_SubId.
            If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

                If (arrRule.Contains(StringTable.sWQM_00)) Then
                    isMCD = True
                    ' Contains converts the integer to its string key, the same key Add uses;
                    ' without this check, an id listed by two kinds would make Collection.Add
                    ' throw on the duplicate key.
                    For Each key As Integer In QM3DCheckIdClass.colMCD
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next
                End If
                If (arrRule.Contains(StringTable.sLXQQ)) Then
                    isQQ = True
                    For Each key As Integer In QM3DCheckIdClass.colQQ
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next
                End If
                If (arrRule.Contains(StringTable.sWQM_03)) Then
                    isKTB = True
                    For Each key As Integer In QM3DCheckIdClass.colKTB
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If


                If (arrRule.Contains(StringTable.sWQM_07)) Then
                    isPole = True
                    ' Column side length is stored as the starting width, so the loop below adds
                    ' each record's width slot on top of it.
                    poleMcmWidth = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, QM3DCheckIdClass)
                    For Each key As Integer In QM3DCheckIdClass.colPoleSide
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If

                If (arrRule.Contains(StringTable.sWQM_01)) Then
                    isGirder = True
                    For Each key As Integer In QM3DCheckIdClass.colgirder
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next
                End If
                If (arrRule.Contains(StringTable.sWQM_02) OrElse arrRule.Contains(StringTable.sWQM_04)) Then
                    isBoard = True
                    For Each key As Integer In QM3DCheckIdClass.colBoard
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sTJB)) Then
                    isStep = True
                    For Each key As Integer In QM3DCheckIdClass.colStep
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sPDB)) Then
                    isRampway = True
                    For Each key As Integer In QM3DCheckIdClass.colRampway
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sTYTG)) Then
                    isTYTG = True
                    For Each key As Integer In QM3DCheckIdClass.colTYTG
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sYX)) Then
                    isYX = True
                    For Each key As Integer In QM3DCheckIdClass.colYX
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sYTB)) Then
                    isYP = True
                    For Each key As Integer In QM3DCheckIdClass.colYP
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sWDX)) Then
                    isCT = True
                    For Each key As Integer In QM3DCheckIdClass.colCT
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sLXGL)) Then
                    isGL = True
                    For Each key As Integer In QM3DCheckIdClass.colGL
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next

                End If
                If (arrRule.Contains(StringTable.sLXTJX)) Then
                    isCrossTJX = True
                    For Each key As Integer In QM3DCheckIdClass.colTJX
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next
                End If

                ' The bottom-girder rule reuses the beam ids in colgirder.
                If (arrRule.Contains(StringTable.sCKB)) Then
                    isBottomGirder = True
                    For Each key As Integer In QM3DCheckIdClass.colgirder
                        If (Not all_SubId.Contains(key)) Then
                            all_SubId.Add(key, key.ToString())
                        End If
                    Next
                End If

            End If
#End Region

        End If

        ' The bottom-hole area and text from GetWQMParam count only under the sCKB rule.
        If isBottomGirder = False Then
            bottomHoleArea = 0
            bottomHoleFormula = ""
        End If

#Region "计算未穿墙体的内装饰构造构件"

        ' IntOutParam must hold whole 23-value records; with a partial last record, reading Item(i
        ' + 22) would fail.
        Dim count As Integer = IntOutParam.Count


        ' Collection indices start at 1, so records begin at 1, 24, 47 and so on; an empty
        ' collection skips the loop. Slots i+4 to i+9, i+20 and i+21 are not read here.
        For i As Integer = 1 To count Step 23

            Dim param9 As Double = IntOutParam.Item(i)
            Dim param10 As Double = IntOutParam.Item(i + 1)
            ' CInt rounds the height slot to a whole number before it is stored as a Double.
            Dim param11 As Double = CInt(IntOutParam.Item(i + 2))
            Dim param12 As Double = IntOutParam.Item(i + 3)
            ' dedCount is reused to hold slot i+10, which is added to ctArea.
            dedCount = CInt(IntOutParam.Item(i + 10))
            Dim param14 As Double = IntOutParam.Item(i + 11)
            Dim param15 As Double = IntOutParam.Item(i + 12)
            Dim param16 As Double = IntOutParam.Item(i + 13)
            Dim param17 As Double = IntOutParam.Item(i + 14)
            ' Slots i+15 to i+18 feed the GL, TYTG, YX and YP areas, and slot i+19 feeds
            ' rampwayArea, whatever the variable names suggest.
            Dim paramQQArray2 As Double = CInt(IntOutParam.Item(i + 15))
            Dim paramQQArray3 As Double = IntOutParam.Item(i + 16)
            Dim paramQQArray4 As Double = IntOutParam.Item(i + 17)
            Dim paramQQArray5 As Double = IntOutParam.Item(i + 18)
            Dim paramGLLengtn15 As Double = IntOutParam.Item(i + 19)
            Dim paramArrayPoint3 As Double = IntOutParam.Item(i + 22)

            ' While mcmHeight is still zero, which holds for the first record and after any record
            ' whose height slot is zero, every area slot is summed. Otherwise the KTB, step, ramp
            ' and YD slots, which GetWQMParam measures on the whole decoration again for each
            ' wall, are skipped; the slab, beam, TYTG, YX and YP slots of each wall's own segment
            ' are summed for every record.
            If (mcmHeight = 0) Then
                poleMcmLen = poleMcmLen + param9
                poleMcmWidth = poleMcmWidth + param10
                mcmHeight = param11
                mcmCount = mcmCount + param12
                ctArea = ctArea + dedCount
                ktbArea = ktbArea + param14
                boardArea = boardArea + param15
                girderArea = girderArea + param16
                stepArea = stepArea + param17
                rampwayArea = rampwayArea + paramGLLengtn15
                ydArea += paramArrayPoint3
                glArea = glArea + paramQQArray2
                tytgArea = tytgArea + paramQQArray3
                yxArea = yxArea + paramQQArray4
                ypArea = ypArea + paramQQArray5
            Else
                poleMcmLen = poleMcmLen + param9
                poleMcmWidth = poleMcmWidth + param10
                mcmHeight = param11
                mcmCount = mcmCount + param12
                ctArea = ctArea + dedCount
                glArea = glArea + paramQQArray2
                boardArea = boardArea + param15
                girderArea = girderArea + param16
                tytgArea = tytgArea + paramQQArray3
                yxArea = yxArea + paramQQArray4
                ypArea = ypArea + paramQQArray5
            End If

        Next

#End Region

        ' Zeroes every total whose rule is absent, so it drops out of both formula and result; for
        ' example, without sWQM_00 the in-wall decoration area, its text and mcmCount all become
        ' zero.
        If Not isMCD Then
            decorateStrFormula = ""
            decorateArea = 0
            mcmCount = 0
        End If
        If Not isKTB Then
            ktbArea = 0
        End If
        If Not isStep Then
            stepArea = 0
        End If
        If Not isRampway Then
            rampwayArea = 0
        End If
        If Not isYD Then
            ydArea = 0
        End If
        If Not isYP Then
            ypArea = 0
        End If
        If Not isCT Then
            ctArea = 0
            ctFormula = ""
        End If
        If Not isGL Then
            glArea = 0
            glFormula = ""
        End If

        ' From here on, the length is the curve length of CurGraphy and the height is the wall
        ' height of curEle; the length summed in the loop and the last record's height are
        ' replaced.
        poleMcmLen = CurGraphy.CalcLen()
        mcmHeight = GetWallHeight(PubModule.m_doc, curEle)

        Dim holeQQAreaOut As Double = 0 '穿墙空间扣减面积
        Dim holeTJXAreaOut As Double = 0 '穿墙空间扣减面积

        ' The wall-crossing skirting-board and dado deductions are computed only when one of their
        ' rules is on and at least one record exists; otherwise both stay zero.
        If (isQQ OrElse isCrossTJX) Then
            If Not IntOutParam Is Nothing AndAlso IntOutParam.Count > 0 Then
                GetOutWallQQAndTJX(IntOutParam, poleMcmLen, poleMcmWidth, isQQ, isCrossTJX, isPole, isMCD, holeQQAreaOut, holeTJXAreaOut)
            End If

        End If


        ' A non-rectangular room replaces calcResult's formula and result outright, while the
        ' rectangular branch appends to whatever calcResult held on entry.
        If (Not isRect) Then

            ' A fresh collection is passed, which GetWQMSubArea receives together with decInter.
            all_SubId = New Collection
            Dim subarea As DecorateClass.decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, CurGraphy,
                                                                       isEmbrasure, isGirder, decInter, all_SubId,
                                                                        countItem, 0, 0)
            ' No scaling by 1000 here, unlike the rectangular branch, so polygonWQMArea and the
            ' subarea figures are used in the units they arrive in.
            calcResult.formula = StringTable.sWQM_08 & CTDbl(polygonWQMArea) & StringTable.sJY & StringTable.slx1 & CTDbl(subarea.InterPoleArea) & StringTable.sJY & StringTable.sWQM_02 & CTDbl(subarea.InterBoardArea) & StringTable.sJY & StringTable.sWQM_00 & CTDbl(subarea.InterMcdArea) & StringTable.sJY & StringTable.sWQM_01 & CTDbl(subarea.InterGirderArea) & StringTable.sJY & StringTable.sWQM_04 & CTDbl(subarea.InterQQArea) & StringTable.sJY & StringTable.sWQM_06 & CTDbl(subarea.InterTJXArea) & StringTable.sJY & StringTable.sWQM_05 & CTDbl(subarea.InterStairArea) & StringTable.sJY & StringTable.sWQM_16 & CTDbl(subarea.InterStepArea) & StringTable.sJY & StringTable.sWQM_17 & CTDbl(subarea.InterRampwayArea) & StringTable.sJY & StringTable.sLXYD & CTDbl(subarea.InterYDArea) & StringTable.sJY & StringTable.sWQM_18 & CTDbl(subarea.InterTYTGArea) & StringTable.sJY & StringTable.sWQM_19 & CTDbl(subarea.InterYXArea) & StringTable.sJY & StringTable.sWQM_20 & CTDbl(subarea.InterYPArea) & StringTable.sJY & StringTable.sWQM_22 & CTDbl(subarea.InterCTArea) & StringTable.sJY & StringTable.sWQM_21 & CTDbl(subarea.InterGLArea) & StringTable.sJY & StringTable.sWQM_12 & CTDbl(subarea.InterKTBArea)
            ' Net area is the polygon area minus every intersected kind that GetWQMSubArea
            ' reports; the flags decide only which collections decInter carried.
            calcResult.result = polygonWQMArea - subarea.InterPoleArea - subarea.InterBoardArea - subarea.InterMcdArea - subarea.InterGirderArea _
                                        - subarea.InterQQArea - subarea.InterTJXArea - subarea.InterStairArea - subarea.InterStepArea - subarea.InterRampwayArea _
                                        - subarea.InterTYTGArea - subarea.InterYXArea - subarea.InterYPArea - subarea.InterCTArea - subarea.InterGLArea - subarea.InterYDArea - subarea.InterKTBArea
        Else
            ' Lengths are divided by 1000 and areas by 1000 twice, so millimetre inputs appear as
            ' metres and square metres in the text.
            calcResult.formula += StringTable.sWQM_08 & CTDbl(poleMcmLen / 1000) & StringTable.sWQM_11 & CTDbl(poleMcmWidth / 1000) & StringTable.sWQM_15 & CTDbl(mcmHeight / 1000) & bottomHoleFormula & StringTable.slx14 & ctFormula & StringTable.slx14 & glFormula _
             & StringTable.sWQM_12 & CTDbl(ktbArea / 1000 / 1000) _
             & StringTable.sJY & StringTable.sWQM_02 & CTDbl(boardArea / 1000 / 1000) & StringTable.sJY & StringTable.sWQM_01 & CTDbl(girderArea / 1000 / 1000) & StringTable.sJY & StringTable.sWQM_18 & CTDbl(tytgArea / 1000 / 1000) & StringTable.sJY & StringTable.sWQM_20 & CTDbl(ypArea / 1000 / 1000) _
             & StringTable.sJY & StringTable.sWQM_19 & CTDbl(yxArea / 1000 / 1000) _
             & StringTable.sJY & StringTable.sWQM_16 & CTDbl(stepArea / 1000 / 1000) _
             & StringTable.sJY & StringTable.sWQM_17 & CTDbl(rampwayArea / 1000 / 1000) _
             & StringTable.sJY & StringTable.sLXYD & CTDbl(ydArea / 1000 / 1000)

            ' Gross area is (length + width) times height plus the bottom-hole area, minus each
            ' gated deduction. Example: length 4000, width 600, height 2800 give 4.6 × 2.8 = 12.88
            ' m²; a slab area of 1,200,000 mm² then leaves 11.68 m².
            calcResult.result += (((poleMcmLen + poleMcmWidth) / 1000 * mcmHeight / 1000 + bottomHoleArea / 1000 / 1000 - ctArea / 1000 / 1000 - glArea / 1000 / 1000) - ktbArea / 1000 / 1000 - boardArea / 1000 / 1000 - girderArea / 1000 / 1000 - ypArea / 1000 / 1000 - tytgArea / 1000 / 1000 - yxArea / 1000 / 1000 - stepArea / 1000 / 1000 - rampwayArea / 1000 / 1000 - ydArea / 1000 / 1000)
            ' Drops a leading sJY separator; the check compares a single character, so it matches
            ' only when sJY is one character long.
            If (calcResult.formula.Length > 0) Then
                If (calcResult.formula.Substring(0, 1) = StringTable.sJY) Then
                    calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                End If
            End If

            ' The in-wall decoration totals from GetWQMParam are deducted after the main formula;
            ' they are already zero when the sWQM_00 rule is absent.
            calcResult.formula += StringTable.sWQM_06 & decorateStrFormula & StringTable.sWQM_16     '扣减墙体内装饰构件面积
            calcResult.result -= decorateArea / 1000 / 1000 '扣减墙体内装饰构件面积

            ' The bay-window area from the caller is deducted only under the sWQM_00 rule.
            If (isMCD) Then
                calcResult.formula += baywindowsFormula
                calcResult.result -= baywindowsArea / 1000 / 1000    '扣减空间内的飘窗面积
            End If

            ' Always appended, even when both wall-crossing areas are zero.
            calcResult.formula += StringTable.sJY & StringTable.sLXQQ & CTDbl(holeQQAreaOut / 1000 / 1000) & StringTable.sJY & StringTable.sLXTJX & CTDbl(holeTJXAreaOut / 1000 / 1000)
            calcResult.result -= (holeQQAreaOut + holeTJXAreaOut) / 1000 / 1000    '扣减与墙/垛相交的踢脚线或者墙裙

        End If

        ' Runs for both room shapes and passes calcResult together with the collected ids.
        GetDedectionsCheckContent(curEle, all_SubId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
#End Region


#Region "结构梁扣减的构件汇总"
#End Region

#Region "结构板扣减的构件汇总"
#End Region

#Region "装饰构件汇总"
    ''' <summary>
    ''' Cabinet-type members, handed to decInter.ColInterGL when arrRule contains sLXGL.
    ''' </summary>
    Private colGL As Collection  '柜类

#End Region
End Class
