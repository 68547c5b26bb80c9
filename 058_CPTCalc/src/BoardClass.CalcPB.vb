' Computes the quantity results of one board element (curEle, outlined by CurGraphy) for each type
' name in dicDataCls that also has an applied count item, and files a current result and a QD
' result under that type name in two parallel collections. Before the loop it gathers everything
' shared: geometry, the condition thresholds parsed from floorParam.calcCondition, the neighbour
' collections and the method modes. It also rebuilds colCrossBoard1 and colCrossBoard2, which the
' later deductions read. Under isQDDERule most types are computed once and mirrored into the QD
' result when GetUserDefineRule returns True and every paired threshold they use matches;
' otherwise they are computed twice, once with Is-side values and once with QD-side values. Other
' types take the GetDedectionsCheckContent and AddResult route. After the loop, and only under
' isQDDERule, GetItemResult, GetQDResult and GetEnterpriseResult process the two collections in
' that order.
Imports Autodesk.Revit.DB
Imports ElevationLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' The method works only on instance state. curEle is the board, CurGraphy its outline and
    ''' floorParam holds the condition texts, while colFloor, colKPole, colTwall and the other col
    ''' fields supply the neighbours to deduct. Nothing is returned. Its effects are the rebuilt
    ''' colCrossBoard1 and colCrossBoard2 and whatever AddResult and the post-processing calls do
    ''' with the two result collections built here.
    ''' </summary>
    Private Sub CalcPB()
        Dim m_doc As Document = PubModule.m_doc
        Dim m_app As Autodesk.Revit.ApplicationServices.Application = PubModule.m_app
        Dim card As Element = curEle

        Dim isCalcHole As Boolean
        ' boardXS is the slope factor that areas and volumes below are multiplied by. A value
        ' within 0.00001 of 1 marks a flat board: it selects the shorter formula texts and permits
        ' the plan-area fast paths. It also feeds radius, so boardXS = 1 gives an angle of 0.
        Dim boardXS As Double = GetBoardXS(m_doc, m_app, card, isCalcHole)
        ' In the Floor branches below, isCross replaces the deduction formulas with the element's
        ' own computed area or volume parameter. This applies both in the '立模面积（㎡）' fast path and
        ' in the two concrete volume fast paths.
        Dim isCross As Boolean = IsMultiplyDraw(curEle, PubModule.m_doc, PubModule.m_app, CurGraphy)


        '获取板块的周长、面积
        Dim perimeter = 0.0

        '当前板块周长
        Dim length As Double = CurGraphy.CalcLen

        Dim areaStr As String = ""
        ' CalcArea fills both outputs. areaStr is the expression shown at the head of the formula
        ' texts. perimeter, despite its name, receives the board area: the formulas below subtract
        ' areas from it, multiply it by Ply and divide by 1000 twice to get ㎡. So a 20 ㎡ board
        ' must arrive as 20,000,000.
        CalcArea(CurGraphy, areaStr, perimeter)
        '异形板挂接的构件可能是比较特别的“构件”，在计算过程中若遇到该构件则需要使用到
        Dim pcSupportGraphy() As CadLib.GraphicsBlock = Nothing

        '判断板扣柱、差柱                
        Dim kbzHigh As Double = 0
        Dim kbzLow As Double = 0
        Dim kbzContent As String = "扣柱高{}…"
        ' GetConditionValue writes the two numbers parsed from the condition text into its last
        ' two arguments. kbzHigh and kbzLow are the Is-side and QD-side limits handed to
        ' CalcBoardVol, and kbzHigh × 1,000,000 is the hole-area limit in the '混凝土体积（m³）' fast
        ' path. The volume-type shared paths require kbzHigh = kbzLow.
        GetConditionValue(kbzContent, kbzHigh, kbzLow)

        '判断板上柱墙基础
        Dim gzLow As Double = 0
        Dim gzHigh As Double = 0
        Dim gzContent As String = "柱墙高{}…"
        ' Here the pair is passed as gzLow then gzHigh. In every later use gzLow is the Is-side
        ' value and gzHigh the QD-side value. gzLow × 1,000,000 is also the hole-area limit in the
        ' '立模面积（㎡）' and '混凝土计入模板（m³）' fast paths. The shared paths of the area and rebar types
        ' require gzLow = gzHigh.
        GetConditionValue(gzContent, gzLow, gzHigh)

        ' These pairs start at Integer.MaxValue and are scaled by 1000 below, which gives
        ' 2,147,483,647,000 if the call leaves them unset. Then zcHeight > waistSupportZHigh is
        ' false, and zcHeight <= waistSupportZHigh true, for any zcHeight below that value.
        Dim waistSupportZHigh As Double = Integer.MaxValue
        Dim waistSupportZLow As Double = Integer.MaxValue
        Dim waistSupportContent As String = "墙腰件扶墙柱的条件{}…"
        ' waistSupportZHigh serves the Is side and waistSupportZLow the QD side in every Calc*
        ' call and height test below. The shared paths that receive them require the two to be
        ' equal.
        GetConditionValue(waistSupportContent, waistSupportZHigh, waistSupportZLow)
        Dim waistSupportKHigh As Double = Integer.MaxValue
        Dim waistSupportKLow As Double = Integer.MaxValue
        ' The K pair is parsed from the same condition text as the Z pair. It is read only by the
        ' '模板按墙-剪力墙、电梯井、集水井面积（㎡）' case, with the Is side taking waistSupportKHigh and the QD side
        ' waistSupportKLow.
        GetConditionValue(waistSupportContent, waistSupportKHigh, waistSupportKLow)

        Dim wallUnderPileLow As Double = Integer.MaxValue
        Dim wallUnderPileHigh As Double = Integer.MaxValue
        Dim wallUnderPileContent As String = "墙下条基{}…"
        ' wallUnderPileLow is the Is-side value and wallUnderPileHigh the QD-side one. The
        ' '立模面积（㎡）' and '混凝土计入模板（m³）' cases also compare wallUnderPileLow directly against
        ' boardPly.
        GetConditionValue(wallUnderPileContent, wallUnderPileLow, wallUnderPileHigh)

        ' Scaling by 1000 puts these six bounds on the same scale as zcHeight, which the
        ' characteristic text divides by 1000 to show '板面标高（m）'. For example, 4.5 becomes 4500.
        ' Rounding to 4 decimals removes floating-point residue, so bounds read from equal text
        ' still compare equal in the '=' gates below. The kbz, gz, 集水井 and 洞高 pairs are not scaled
        ' here; they are multiplied by 1,000,000 where they serve as area limits.
        waistSupportZHigh = Math.Round(waistSupportZHigh * 1000, 4, MidpointRounding.AwayFromZero)
        waistSupportZLow = Math.Round(waistSupportZLow * 1000, 4, MidpointRounding.AwayFromZero)
        waistSupportKHigh = Math.Round(waistSupportKHigh * 1000, 4, MidpointRounding.AwayFromZero)
        waistSupportKLow = Math.Round(waistSupportKLow * 1000, 4, MidpointRounding.AwayFromZero)
        wallUnderPileLow = Math.Round(wallUnderPileLow * 1000, 4, MidpointRounding.AwayFromZero)
        wallUnderPileHigh = Math.Round(wallUnderPileHigh * 1000, 4, MidpointRounding.AwayFromZero)

        '获取板与其他构件搭接          
        Dim colGirderEndCross As Collection = GetBoardGirderEndCrossGirder(curEle, colGirder) '获取主次梁端部搭接

        ' mTotalCalcStr is filled by GetBoardSideArea with the side-deduction text. The flat-board
        ' side formula wraps that text in '-(...)'.
        Dim mTotalCalcStr As String = ""
        Dim IsQDDERule As Boolean = PubModule.IsUserDefineRule
        ' wallHoleAreaStr1, board1KdVol and board1ZdVol hold the hole figures of the '立模面积（㎡）'
        ' fast path, where board1ZdVol is added back into the area. wallHoleAreaStr1 and
        ' board1ZdVol are cleared there when the rule list lacks '洞侧'.
        Dim wallHoleAreaStr1 As String = String.Empty

        Dim board1KdVol As Double = 0
        Dim board1ZdVol As Double = 0
        Dim board1KdVolQD As Double = 0
        Dim board1ZdVolQD As Double = 0
        Dim IsUserDefineRule As Boolean = PubModule.IsUserDefineRule

        Dim high1 As Double = 0
        Dim high2 As Double = 0
        Dim conditionContentJSJ As String = "集水井高{}…"
        ' The pair is parsed only when calcCondition contains exactly '集水井高{}…'. Otherwise both
        ' values become Integer.MaxValue, so the high1 = high2 checks still pass and high1 ×
        ' 1,000,000 becomes a very large limit for GetPoleArea.
        If Me.floorParam.calcCondition.Contains("集水井高{}…") Then
            GetConditionValue(conditionContentJSJ, high1, high2)
        Else
            high1 = Integer.MaxValue
            high2 = Integer.MaxValue
        End If

        Dim highDG1 As Double = 0
        Dim highDG2 As Double = 0
        Dim conditionContentDG As String = "、洞高{};"
        ' highDG1 and highDG2 follow the same rule. highDG1 is the Is-side value passed to
        ' CalcBoardVol and CalcBoardCgVol. Scaled by 1,000,000, it is also the pole limit in the
        ' '混凝土体积（m³）' fast path.
        If Me.floorParam.calcCondition.Contains("、洞高{};") Then
            GetConditionValue(conditionContentDG, highDG1, highDG2)
        Else
            highDG1 = Integer.MaxValue
            highDG2 = Integer.MaxValue
        End If

        Dim colZMFloor As CadLib.GraphicsBlock() = Nothing
        Dim colZDYFloor As CadLib.GraphicsBlock() = Nothing
        ' These accumulators, like board1ZdVolQD and board1KdVolQD above, are declared once for
        ' the whole method, not once per type. A case that does not assign one works with whatever
        ' an earlier type in the loop left in it. For example, board1ZdVolQD is assigned only when
        ' '洞口' is in the rule list, and board1KdVolQD is only increased by jsjDedArea when '洞口' is
        ' absent.
        Dim poleArea As Double = 0
        Dim poleAreaQD As Double = 0
        Dim isUserRule1 As Boolean = PubModule.IsUserDefineRule
        Dim hjdArea As Double = 0
        Dim isUserRule2 As Boolean = PubModule.IsUserDefineRule
        Dim isUserRule3 As Boolean = PubModule.IsUserDefineRule
        Dim isUserRule4 As Boolean = PubModule.IsUserDefineRule
        Dim girderVol As Double = 0
        Dim tWallVol As Double = 0
        Dim jsjVol As Double = 0
        Dim dgVol As Double = 0
        Dim tWallDedArea As Double = 0
        Dim ljyDedArea As Double = 0
        Dim jsjDedArea As Double = 0
        Dim dgDedArea As Double = 0
        Dim slabEdgeDedArea As Double = 0
        Dim isUserRule5 As Boolean = PubModule.IsUserDefineRule
        Dim girderDedArea As Double = 0
        Dim isUserRule6 As Boolean = PubModule.IsUserDefineRule
        Dim boardOverArea As Double = 0
        Dim boardOverVol As Double = 0
        Dim isUserRule7 As Boolean = PubModule.IsUserDefineRule
        Dim isUserRule8 As Boolean = PubModule.IsUserDefineRule
        Dim isUserRule9 As Boolean = PubModule.IsUserDefineRule

        Dim jsjHoles As Collection = Nothing
        ' GetJSJParam returns the parameter collection and fills jsjHoles through its ByRef
        ' argument. jsjHoles is what the fast paths deduct by default; a rule entry '集水井' switches
        ' them to jsjParam instead.
        Dim jsjParam As Collection = GetJSJParam(curEle, colJSJ, jsjHoles)
        ' dgParam is used only when a rule list names '电梯井'; otherwise dgCol stays Nothing in
        ' those paths.
        Dim dgParam As Collection = GetDGParam(curEle, colDG)

        Dim slabEdgeSolid As Solid = Nothing
        Dim slabEdgeStr As String = ""
        Dim slabEdgeVol As Double = 0
        Dim slabEdgeArea1 As Double = 0
        Dim slabEdgeArea2 As Double = 0
        Dim slabEdgeFaces1 As New List(Of Face)
        Dim slabEdgeFaces2 As New List(Of Face)
        ' GetSlabEdgeInfo fills all of its ByRef outputs at once. slabEdgeArea1 travels with
        ' slabEdgeFaces1 and slabEdgeArea2 with slabEdgeFaces2 into the area helpers.
        ' slabEdgeSolid, slabEdgeVol and slabEdgeStr go into the volume helpers.
        GetSlabEdgeInfo(curEle, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, colSlabEdge2, slabEdgeStr, slabEdgeVol)

        Dim bottomArea As Double = 0
        Dim sideArea As Double = 0
        Dim holeSideArea As Double = 0
        Dim boardVolume As Double = 0
        Dim bottomFaces As New List(Of Face)
        Dim sideFaces As New List(Of Face)
        Dim holeSideFaces As New List(Of Face)
        ' IsStanderBoard decides whether the board may use the plan-area formulas. Through its
        ' ByRef arguments it also returns the bottom, side and hole-side faces with their areas,
        ' plus the board volume. The face lists feed GetIntersectModule and the check-content
        ' calls in '立模面积（㎡）'. boardVolume replaces area × thickness when the board is not
        ' standard.
        Dim isStandard As Boolean = IsStanderBoard(curEle, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, boardVolume)

        ' Both collections are recreated on every call, so neighbours from a previous board do not
        ' carry over. They reach BoardInterElem as colInterBoard1 and colInterBoard2 when a rule
        ' names '板'.
        Me.colCrossBoard1 = New Collection
        Me.colCrossBoard2 = New Collection
        '若要进行叠合板的计算，需要将另一部分的板所占的空间也要求出
        Dim boardSolid As Solid = Nothing
        Dim otherSolid As Solid = Nothing
        ' This test selects the partition rule. A standard board whose factor is within 0.00001 of
        ' 1 uses the strict AND rule below; every other board uses the OR rule. Both branches
        ' obtain the solids the same way.
        If isStandard AndAlso Math.Abs(boardXS - 1) < 0.00001 Then
            ' GetBoardSolid returns the board solid and fills otherSolid. Every Calc* helper
            ' receives the two solids together.
            boardSolid = GetBoardSolid(Me.curEle, isStandard, otherSolid)
            '平口板
            For Each tmepFloor As Element In Me.colFloor
                ' Each neighbour's slope factor is computed with isCalcHole passed as False.
                Dim tmepFloorXS As Double = GetBoardXS(PubModule.m_doc, PubModule.m_app, tmepFloor, False)

                ' Strict rule: a floor goes to colCrossBoard1 only if its Id is greater AND it is
                ' flat. For example, with curEle Id 100, a flat floor with Id 120 goes to
                ' colCrossBoard1. A sloped floor with Id 120, or any floor with Id 80, goes to
                ' colCrossBoard2.
                If tmepFloor.Id.IntegerValue > curEle.Id.IntegerValue AndAlso Math.Abs(tmepFloorXS - 1) < 0.00001 Then
                    '前板
                    Me.colCrossBoard1.Add(tmepFloor)
                Else
                    Me.colCrossBoard2.Add(tmepFloor)
                End If
            Next
        Else
            boardSolid = GetBoardSolid(Me.curEle, isStandard, otherSolid)
            '其他板件用编号来判断
            For Each tmepFloor As Element In Me.colFloor
                Dim tmepFloorXS As Double = GetBoardXS(PubModule.m_doc, PubModule.m_app, tmepFloor, False)

                ' Lenient rule: a floor goes to colCrossBoard1 if its Id is greater OR it is flat.
                ' With curEle Id 100, a flat floor with Id 80 and a sloped floor with Id 120 both
                ' land in colCrossBoard1. Only a sloped floor with a smaller Id lands in
                ' colCrossBoard2.
                If tmepFloor.Id.IntegerValue > curEle.Id.IntegerValue OrElse Math.Abs(tmepFloorXS - 1) < 0.00001 Then
                    '前板
                    Me.colCrossBoard1.Add(tmepFloor)
                Else
                    Me.colCrossBoard2.Add(tmepFloor)
                End If
            Next
        End If

        '获取图上定位的内容
        '两个前提条件：①一个板一个标注②标注文字包含√的关键字
        Dim lightTrough = -1
        Dim tuQiangDistance = -1
        Dim tqResult As String = String.Empty
        Dim cptContent As String = ""
        ' GetTQD reads the on-drawing label for this board. lightTrough and tuQiangDistance are
        ' inferred as Integer from the -1 literal and start at -1. tqResult and cptContent receive
        ' the label text used for the remarks and characteristics below.
        GetTQD(curEle, "", lightTrough, tuQiangDistance, tqResult, cptContent)

        '判断定位的结果文字是否包含"M"
        Dim cptContentIsMs As Boolean = IsMs(tqResult)

        ' radius is the angle, in degrees, whose cosine is 1/boardXS. boardXS = 1 gives Acos(1) =
        ' 0, boardXS = 2 gives Acos(0.5) = 60, and boardXS = 1.4142 gives about 45. A value of 0
        ' is what the 'radius = 0' tests in the vertical-formwork and volume cases treat as flat.
        ' It is also written into sCommon as '坡度系数'.
        Dim radius As Double = CTDbl(Math.Acos(1 / boardXS) * 180 / Math.PI)

        '将存在属性的对象分类  key=类型名称  value=该类型下的数据
        Dim dicDataCls = GetClassnameCount(MemoryProperDataClass.CurType)

        ' Both collections are keyed by the type name, and a VB Collection raises an error on a
        ' repeated key. Every branch below therefore adds at most once per collection and then
        ' leaves through Continue For.
        Dim resultsIs As New Collection '当前计算结果
        Dim resultsQd As New Collection '清单结果

        '计算项目的编码
        Dim CurProClass As String = MemoryProperDataClass.CurType

        Dim voidType As String = String.Empty '空洞名称
        '添加的属性
        Dim acd = GetAppliedCountItem()

        ' Each rule is read twice: GetMethodValue for the Is side and GetMethodQDValue for the QD
        ' side. The shared paths below compare the matching .mode values and fall back to separate
        ' computation when they differ.
        Dim methodValueMb = GetMethodValue("模板清单工程量计算规则")
        Dim methodValue = GetMethodValue("混凝土清单工程量计算规则1")
        Dim methodValueWall = GetMethodValue("混凝土按墙清单工程量计算规则")

        Dim upDowMode As Boolean = False
        ' upDowMode is True only when the mode text is exactly '区分'. Any other mode, including
        ' '不计算', leaves it False.
        If methodValue.mode = "区分" Then
            upDowMode = True
        End If

        Dim methodValueCg = GetMethodValue("钢筋清单工程量计算规则")
        Dim methodValueMbQD = GetMethodQDValue("模板清单工程量计算规则")
        Dim methodValueQD = GetMethodQDValue("混凝土清单工程量计算规则1")
        Dim methodValueWallQD = GetMethodQDValue("混凝土按墙清单工程量计算规则")
        Dim upDowModeQD = False
        If methodValueQD.mode = "区分" Then
            upDowModeQD = True
        End If

        Dim methodValueCgQD = GetMethodQDValue("钢筋清单工程量计算规则")

        '构造计算式中共有的部分
        Dim sCommon As String = ""
        '加构造
        AddCharacteristic(curEle, sCommon)
        ' sCommon is built once and shared by every result. The order of these calls fixes the
        ' order of its text: the element's own characteristics first, then the label, thickness,
        ' slope and level, and the annotations last.
        AddTQDCharacteristic(lightTrough, tuQiangDistance, cptContentIsMs, cptContent, sCommon)

        '添加常用的的特征
        AddCharacteristic("板厚（m）", CTDbl(Ply / 1000), sCommon)
        AddCharacteristic("坡度系数", radius, sCommon)
        ' Ply and zcHeight are held in millimetres and shown in metres: Ply 120 appears as 0.12
        ' and zcHeight 3600 as 3.6. radius is shown in degrees as computed.
        AddCharacteristic("板面标高（m）", CTDbl(zcHeight / 1000), sCommon)

        ' Annotations are appended after all characteristics. curResult and qdResult then take the
        ' finished string for every type.
        AddAnnotation(curEle, sCommon) '添加标注

        '循环处理对象，根据不同的条件分组
        For Each CurType As String In dicDataCls
            ' Only types that also appear in acd are computed. Any other entry of dicDataCls is
            ' skipped, and no result of any kind is filed for it.
            If acd.Contains(CurType) = True Then
                Dim mResult As New Collection
                ' Both results start with the same characteristic text and the same remark. From
                ' here each case either fills them separately with Is-side and QD-side values, or
                ' fills curResult and copies it across.
                Dim curResult As New CptLib.CalcResult With {.characteristic = sCommon, .remark = GetRemark(curEle, curValue.cptClass, CurType)}
                Dim qdResult As New CptLib.CalcResult With {.characteristic = sCommon, .remark = GetRemark(curEle, curValue.cptClass, CurType)}

                Select Case CurType
                    Case "厚" '厚（m）
                        ' Ply / 1000 converts millimetres to metres, so Ply 150 gives 0.15 in both
                        ' the formula text and the result.
                        curResult.formula = "厚度" & CTDbl(Ply / 1000)
                        curResult.result = Ply / 1000

                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                        ' AddResult receives both collections but only curResult; qdResult is not
                        ' passed to it. The rule-driven branches below instead call Add on each
                        ' collection themselves.
                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "水平投影面积（㎡）" '水平投影面积（㎡）
                        ' Solids are fetched at the fine detail level. Only solids whose graphics
                        ' style is named 'CPT_面层' are summed, so a board without such a solid
                        ' gives 0.
                        Dim solids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                        Dim sum As Double = 0.0

                        For Each temp As Solid In solids
                            Dim graphicStyle As GraphicsStyle = CType(PubModule.m_doc.GetElement(temp.GraphicsStyleId), GraphicsStyle)

                            If graphicStyle IsNot Nothing AndAlso graphicStyle.Name = "CPT_面层" Then
                                ' Solid.Volume is in cubic feet, and × 304.8³ converts it to cubic
                                ' millimetres; the three divisions by 1000 below then give cubic
                                ' metres. Example: 1 ft³ becomes 28,316,846.6 mm³, which becomes
                                ' 0.0283.
                                sum += temp.Volume * 304.8 * 304.8 * 304.8
                            End If
                        Next

                        ' The formula text here holds only the number, with no label before it.
                        curResult.formula = CTDbl(sum / 1000 / 1000 / 1000)
                        curResult.result = sum / 1000 / 1000 / 1000

                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "模板面积（㎡）" '模板面积（㎡）
                        ' AddTQDRemark runs before the rule branches. When totalRemark1 and
                        ' totalRemark2 are later prefixed onto the remarks, they end up in front
                        ' of whatever this call added.
                        AddTQDRemark(lightTrough, tuQiangDistance, cptContentIsMs, cptContent, curResult, qdResult)
                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""
                        ' Without isQDDERule this type takes the plain route. With it,
                        ' GetBigBiasInstanceRemark first builds one slope remark per side from
                        ' calcCondition and calcConditionQD.
                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            Dim totalRemark1 As String = "", totalRemark2 As String = ""

                            GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, radius, totalRemark1, totalRemark2)

                            ' A single computation applies when GetUserDefineRule returns True and
                            ' both pairs that CalcBoardVol reads agree (highDG1 = highDG2 and
                            ' kbzHigh = kbzLow). The QD result then mirrors the Is result, and
                            ' conditionResult2 goes unused.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso highDG1 = highDG2 AndAlso kbzHigh = kbzLow Then
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, curResult, CurType)
                                qdResult.col3DCheckAddContent = curResult.col3DCheckAddContent
                                qdResult.col3DCheckDedContent = curResult.col3DCheckDedContent

                                ' Order matters here. The QD remark is built from curResult.remark
                                ' before the next line prefixes totalRemark1; reversing the two
                                ' lines would give the QD remark both prefixes.
                                qdResult.remark = totalRemark2 & curResult.remark
                                curResult.remark = totalRemark1 & curResult.remark

                                ' Formula, result and the two 3D check lists are copied across
                                ' rather than recomputed, so both sides report identical numbers.
                                qdResult.formula = curResult.formula
                                qdResult.result = curResult.result

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                                Continue For
                            Else
                                ' Each side is computed on its own. The Is side uses
                                ' conditionResult1, highDG1 and kbzHigh; the QD side uses
                                ' conditionResult2, highDG2 and kbzLow.
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, curResult, CurType)
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG2, kbzLow, qdResult, CurType)
                                curResult.remark = totalRemark1 & curResult.remark
                                qdResult.remark = totalRemark2 & qdResult.remark
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        Else
                            '检查扣减和附加的情况
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                            AddResult(resultsIs, resultsQd, curResult, CurType)
                        End If
                        Continue For
                    Case "混凝土（m³）"
                        ' The height remark is added per side. With isBoardAmountByHeight on and
                        ' CGCondition 3600, zcHeight 4200 adds the '板面高' remark to curResult,
                        ' while a zcHeightQD of 3000 adds nothing to qdResult.
                        If Me.isBoardAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curResult.remark += "板面高" & CTDbl(zcHeight) & "…"
                        End If
                        If Me.isBoardAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            qdResult.remark += "板面高" & CTDbl(zcHeightQD) & "…"
                        End If
                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""

                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            Dim totalRemark1 As String = "", totalRemark2 As String = ""

                            GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, radius, totalRemark1, totalRemark2)

                            ' CalcBoardVol also receives CurType, so the same helper serves both
                            ' '模板面积（㎡）' and this type with an identical gate; what it fills for
                            ' each type is decided inside it.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso highDG1 = highDG2 AndAlso kbzHigh = kbzLow Then
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, curResult, CurType)
                                qdResult.col3DCheckAddContent = curResult.col3DCheckAddContent
                                qdResult.col3DCheckDedContent = curResult.col3DCheckDedContent

                                qdResult.remark = totalRemark2 & curResult.remark
                                curResult.remark = totalRemark1 & curResult.remark

                                qdResult.formula = curResult.formula
                                qdResult.result = curResult.result

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                                Continue For
                            Else
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, curResult, CurType)
                                CalcBoardVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG2, kbzLow, qdResult, CurType)
                                curResult.remark = totalRemark1 & curResult.remark
                                qdResult.remark = totalRemark2 & qdResult.remark
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        Else
                            '检查扣减和附加的情况
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                            AddResult(resultsIs, resultsQd, curResult, CurType)
                        End If
                        Continue For
                    Case "混凝土按墙（m³）"
                        ' This type exists only under isQDDERule. Without it, nothing is filed for
                        ' this type in either collection.
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If
                        Dim zdcResultIs As ArrayList = Nothing
                        Dim zdcResultQd As ArrayList = Nothing

                        ' The shared path needs every input of CalcBoardCgVol to match between the
                        ' sides: zcHeight and zcHeightQD, the highDG and kbz pairs, and the rebar,
                        ' formwork and wall modes. For example, a formwork mode that differs from
                        ' its QD counterpart forces separate computation even when the heights
                        ' agree.
                        If GetUserDefineRule(CurProClass, CurType, zdcResultIs, zdcResultQd) = True AndAlso zcHeight = zcHeightQD AndAlso highDG1 = highDG2 AndAlso kbzHigh = kbzLow AndAlso methodValueCg.mode = methodValueCgQD.mode AndAlso methodValueMb.mode = methodValueMbQD.mode AndAlso methodValueWall.mode = methodValueWallQD.mode Then
                            ' With wall mode '不计算' the call is skipped. curResult is still added
                            ' to both collections as initialised, carrying only its characteristic
                            ' and remark.
                            If methodValueWall.mode <> "不计算" Then
                                CalcBoardCgVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, zcHeight, zdcResultIs, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, methodValueCg, methodValueMb, curResult, CurType, sCommon)
                            End If
                            resultsIs.Add(curResult, CurType)
                            resultsQd.Add(curResult, CurType)
                            Continue For
                        Else
                            If methodValueWall.mode <> "不计算" Then
                                CalcBoardCgVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, zcHeight, zdcResultIs, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG1, kbzHigh, methodValueCg, methodValueMb, curResult, CurType, sCommon)
                            End If
                            ' Each side checks its own wall mode, so one side can be computed
                            ' while the other is filed without computation.
                            If methodValueWallQD.mode <> "不计算" Then
                                CalcBoardCgVol(boardSolid, otherSolid, perimeter, areaStr, boardVolume, isStandard, boardXS, isCross, slabEdgeSolid, slabEdgeVol, slabEdgeStr, zcHeightQD, zdcResultQd, colGirderEndCross, jsjParam, jsjHoles, dgParam, highDG2, kbzLow, methodValueCgQD, methodValueMbQD, qdResult, CurType, sCommon)
                            End If
                            resultsIs.Add(curResult, CurType)
                            resultsQd.Add(qdResult, CurType)
                        End If
                        Continue For
                    Case "模板按墙（㎡）"
                        Dim moban2 As Double = 0
                        ' moban2 is the element's HOST_VOLUME_COMPUTED value in cubic feet ×
                        ' 0.3048³, which gives cubic metres; for example, 10 ft³ gives 0.2832.
                        ' Element types outside these four keep 0.
                        If TypeOf curEle Is Floor OrElse TypeOf curEle Is Ceiling OrElse TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                            moban2 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                        End If

                        If Me.isBoardAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curResult.remark += "板面高" & CTDbl(zcHeight) & "…"
                        End If
                        If Me.isBoardAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            qdResult.remark += "板面高" & CTDbl(zcHeightQD) & "…"
                        End If

                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""

                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            Dim totalRemark1 As String = "", totalRemark2 As String = ""

                            GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, radius, totalRemark1, totalRemark2)

                            ' This gate lists the pairs that CalcBoardArea reads: heights, high1
                            ' and high2, gz, waist-support Z and wall-under-pile. The highDG and
                            ' kbz pairs play no part in this type.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso zcHeight = zcHeightQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso waistSupportZHigh = waistSupportZLow AndAlso wallUnderPileLow = wallUnderPileHigh Then
                                ' On the shared path the Is-side waistSupportZHigh and
                                ' wallUnderPileLow are passed. The gate guarantees they equal
                                ' their QD-side partners.
                                CalcBoardArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, waistSupportZHigh, wallUnderPileLow, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, curResult, CurType)

                                qdResult.col3DCheckAddContent = curResult.col3DCheckAddContent
                                qdResult.col3DCheckDedContent = curResult.col3DCheckDedContent

                                qdResult.remark = totalRemark2 & curResult.remark
                                curResult.remark = totalRemark1 & curResult.remark

                                qdResult.formula = curResult.formula
                                qdResult.result = curResult.result

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                                Continue For
                            Else
                                CalcBoardArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, waistSupportZHigh, wallUnderPileLow, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, curResult, CurType)
                                ' The QD call substitutes every QD-side value: zcHeightQD,
                                ' waistSupportZLow, wallUnderPileHigh, conditionResult2, high2 and
                                ' gzHigh.
                                CalcBoardArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeightQD, waistSupportZLow, wallUnderPileHigh, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, qdResult, CurType)
                                curResult.remark = totalRemark1 & curResult.remark
                                qdResult.remark = totalRemark2 & qdResult.remark
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        End If
                        ' Without isQDDERule this type files nothing, because no Else branch calls
                        ' AddResult.
                        Continue For
                    Case "模板铺底面积（㎡）"
                        Dim moban2 As Double = 0
                        If TypeOf curEle Is Floor OrElse TypeOf curEle Is Ceiling OrElse TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                            moban2 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                        End If

                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            ' The gate checks only the high and gz pairs, the two thresholds
                            ' CalcBoardTYArea receives. No slope remark is built for this type.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso high1 = high2 AndAlso gzLow = gzHigh Then
                                CalcBoardTYArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, curResult, CurType)
                                resultsIs.Add(curResult, CurType)
                                ' On the shared path curResult alone is filed in both collections,
                                ' and qdResult is left as initialised.
                                resultsQd.Add(curResult, CurType)
                            Else
                                CalcBoardTYArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, curResult, CurType)
                                CalcBoardTYArea(boardSolid, otherSolid, perimeter, areaStr, moban2, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, qdResult, CurType)
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If

                        Else
                            ' Without isQDDERule this case skips explicitly, so no result is filed
                            ' for this type.
                            Continue For
                        End If
                        Continue For
                    Case "钢筋（kg）"
                        ' Rebar takes the plain route when the rule name lacks '先计算墙,再计算板' and
                        ' CGCondition is 0. For example, CGCondition 0 with any other rule name
                        ' gives the plain result, while CGCondition 3600 continues to the
                        ' height-based path below.
                        If Not PubModule.curCalcRuleName.Contains("先计算墙,再计算板") AndAlso PubModule.CGCondition = 0 Then
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                            AddResult(resultsIs, resultsQd, curResult, CurType)
                            Continue For
                        End If

                        ' Unlike the other height remarks, these are added whenever
                        ' isBoardAmountByHeight is on, without comparing the height to
                        ' CGCondition.
                        If Me.isBoardAmountByHeight Then
                            curResult.remark += "板面高" & CTDbl(zcHeight) & "…"
                        End If

                        If Me.isBoardAmountByHeight Then
                            qdResult.remark += "板面高" & CTDbl(zcHeightQD) & "…"
                        End If

                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""

                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            Dim totalRemark1 As String = "", totalRemark2 As String = ""

                            GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, radius, totalRemark1, totalRemark2)

                            ' This gate is the widest. Besides the heights and the high, gz,
                            ' waist-support and wall-under-pile pairs, the concrete, formwork and
                            ' rebar modes and upDowMode must all match, because CalcBoardCGArea
                            ' reads every one of them.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso zcHeight = zcHeightQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso methodValue.mode = methodValueQD.mode AndAlso methodValueMb.mode = methodValueMbQD.mode AndAlso methodValueCg.mode = methodValueCgQD.mode AndAlso upDowMode = upDowModeQD AndAlso waistSupportZHigh = waistSupportZLow AndAlso wallUnderPileLow = wallUnderPileHigh Then
                                CalcBoardCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, waistSupportZHigh, wallUnderPileLow, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, methodValue, methodValueMb, methodValueCg, upDowMode, curResult, CurType, sCommon)

                                qdResult.col3DCheckAddContent = curResult.col3DCheckAddContent
                                qdResult.col3DCheckDedContent = curResult.col3DCheckDedContent
                                qdResult.remark = totalRemark2 & curResult.remark
                                curResult.remark = totalRemark1 & curResult.remark

                                qdResult.formula = curResult.formula
                                qdResult.result = curResult.result

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                                Continue For
                            Else
                                CalcBoardCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, waistSupportZHigh, wallUnderPileLow, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, methodValue, methodValueMb, methodValueCg, upDowMode, curResult, CurType, sCommon)
                                ' The QD call takes every QD-side value, including methodValueQD,
                                ' methodValueMbQD, methodValueCgQD and upDowModeQD.
                                CalcBoardCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeightQD, waistSupportZLow, wallUnderPileHigh, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, methodValueQD, methodValueMbQD, methodValueCgQD, upDowModeQD, qdResult, CurType, sCommon)

                                curResult.remark = totalRemark1 & curResult.remark
                                qdResult.remark = totalRemark2 & qdResult.remark
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        End If
                        Continue For
                    Case "集水井、电梯井留洞"
                        Dim xzXuanZhu As New Collection
                        Dim xzDgXuanZhu As New Collection
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If
                        ' GetItemAddValue fills two flat collections of pairs for the '板面标高（m）'
                        ' item. Each odd position holds a value that is multiplied by 1000 before
                        ' comparing with zcHeight, and the following even position holds the key
                        ' its result is filed under. The first list builds the collection for
                        ' resultsIs and the second the one for resultsQd.
                        Dim zmLXDgTsJs1 As Collection = Nothing
                        Dim zmLXDgTsJs2 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, CurType, "板面标高（m）", zmLXDgTsJs1, zmLXDgTsJs2)
                        Dim ishoulds As ArrayList = Nothing
                        Dim isBigger As ArrayList = Nothing
                        ' When the gate holds, a single cache tmpDZ serves both lists. A value
                        ' already computed for the first list is then copied for the second list
                        ' instead of being recomputed with QD-side inputs, which the gate makes
                        ' equal.
                        If GetUserDefineRule(CurProClass, CurType, ishoulds, isBigger) = True AndAlso zcHeight = zcHeightQD AndAlso upDowMode = upDowModeQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso methodValueCg.mode = methodValueCgQD.mode AndAlso methodValueMb.mode = methodValueMbQD.mode AndAlso methodValue.mode = methodValueQD.mode AndAlso waistSupportZHigh = waistSupportZLow Then
                            Dim tmpDZ As New Collection
                            ' Collection indexes start at 1 and the loop steps by 2. With Count 4,
                            ' index takes 1 and 3, reading values at 1 and 3 and keys at 2 and 4.
                            ' The list must hold whole pairs, because index + 1 is read for every
                            ' index.
                            If zmLXDgTsJs1.Count > 0 Then
                                For index As Integer = 1 To zmLXDgTsJs1.Count Step 2
                                    ' A value seen before reuses a copy of its cached result,
                                    ' which is still filed under the new key, so two keys with the
                                    ' same value share one computation.
                                    If tmpDZ.Contains(zmLXDgTsJs1(index)) Then
                                        qdResult = CType(tmpDZ(zmLXDgTsJs1(index)), CptLib.CalcResult).Copy()
                                        ' Output keys must be unique within a list, since
                                        ' Collection.Add raises on a repeated key. Repeated values
                                        ' are allowed, because the cache handles them.
                                        xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                    Else
                                        ' The value is converted before the comparison. A value of
                                        ' 3.6 gives m = 3600, and the board is computed only if
                                        ' zcHeight > 3600, zcHeight <= waistSupportZHigh and the
                                        ' concrete mode is not '不计算'.
                                        Dim m As Double = zmLXDgTsJs1(index) * 1000
                                        If zcHeight > m AndAlso zcHeight <= waistSupportZHigh AndAlso methodValue.mode <> "不计算" Then
                                            Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowMode, high1, gzLow, m, waistSupportZHigh, zcHeight, ishoulds, methodValueCg.mode, methodValueMb.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, qdResult, sCommon)
                                        End If
                                        ' When the test fails, qdResult is filed as it stands.
                                        ' That is either the result created for this type or the
                                        ' copy left by an earlier iteration. A copy goes to the
                                        ' output and another to the cache.
                                        xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                        tmpDZ.Add(qdResult.Copy(), zmLXDgTsJs1(index))
                                    End If
                                Next
                            End If

                            If zmLXDgTsJs2.Count > 0 Then
                                For index As Integer = 1 To zmLXDgTsJs2.Count Step 2
                                    If tmpDZ.Contains(zmLXDgTsJs2(index)) Then
                                        curResult = CType(tmpDZ(zmLXDgTsJs2(index)), CptLib.CalcResult).Copy()
                                        xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                    Else
                                        Dim m As Double = zmLXDgTsJs2(index) * 1000
                                        If zcHeightQD > m AndAlso zcHeightQD <= waistSupportZLow AndAlso methodValueQD.mode <> "不计算" Then
                                            Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowModeQD, high2, gzHigh, m, waistSupportZLow, zcHeightQD, isBigger, methodValueCgQD.mode, methodValueMbQD.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, curResult, sCommon)
                                        End If
                                        xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                        tmpDZ.Add(curResult.Copy(), zmLXDgTsJs2(index))
                                    End If
                                Next
                            End If

                            ' The whole keyed collection, not a single result, is filed under the
                            ' type name. Readers of resultsIs and resultsQd therefore find a
                            ' nested Collection for this type.
                            resultsIs.Add(xzDgXuanZhu, CurType)
                            resultsQd.Add(xzXuanZhu, CurType)
                            Continue For
                        End If

                        ' When the gate fails, the separate caches tmpDZ1 and tmpDZ2 keep the two
                        ' sides apart. The second list is then computed with zcHeightQD,
                        ' waistSupportZLow, upDowModeQD, high2, gzHigh and isBigger.
                        Dim tmpDZ1 As New Collection
                        If zmLXDgTsJs1.Count > 0 Then
                            For index As Integer = 1 To zmLXDgTsJs1.Count Step 2
                                If tmpDZ1.Contains(zmLXDgTsJs1(index)) Then
                                    qdResult = CType(tmpDZ1(zmLXDgTsJs1(index)), CptLib.CalcResult).Copy()
                                    xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                Else
                                    Dim m As Double = zmLXDgTsJs1(index) * 1000
                                    If zcHeight > m AndAlso zcHeight <= waistSupportZHigh AndAlso methodValue.mode <> "不计算" Then
                                        Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowMode, high1, gzLow, m, waistSupportZHigh, zcHeight, ishoulds, methodValueCg.mode, methodValueMb.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, qdResult, sCommon)
                                    End If
                                    xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                    tmpDZ1.Add(qdResult.Copy(), zmLXDgTsJs1(index))
                                End If
                            Next
                        End If

                        Dim tmpDZ2 As New Collection
                        If zmLXDgTsJs2.Count > 0 Then
                            For index As Integer = 1 To zmLXDgTsJs2.Count Step 2
                                If tmpDZ2.Contains(zmLXDgTsJs2(index)) Then
                                    curResult = CType(tmpDZ2(zmLXDgTsJs2(index)), CptLib.CalcResult).Copy()
                                    xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                Else
                                    Dim m As Double = zmLXDgTsJs2(index) * 1000
                                    ' The QD side tests zcHeightQD against the value and
                                    ' waistSupportZLow, and checks methodValueQD.mode. Example:
                                    ' value 4.5 with zcHeightQD 4800 and waistSupportZLow 6000 is
                                    ' computed, but zcHeightQD 4500 is not, because the test is
                                    ' strictly greater.
                                    If zcHeightQD > m AndAlso zcHeightQD <= waistSupportZLow AndAlso methodValueQD.mode <> "不计算" Then
                                        Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowModeQD, high2, gzHigh, m, waistSupportZLow, zcHeightQD, isBigger, methodValueCgQD.mode, methodValueMbQD.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, curResult, sCommon)
                                    End If
                                    xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                    tmpDZ2.Add(curResult.Copy(), zmLXDgTsJs2(index))
                                End If
                            Next
                        End If
                        resultsIs.Add(xzDgXuanZhu, CurType)
                        resultsQd.Add(xzXuanZhu, CurType)
                        Continue For
                    Case "自定义钢筋（kg）"
                        Dim xzXuanZhu As New Collection
                        Dim xzDgXuanZhu As New Collection
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If
                        Dim zmLXDgTsJs1 As Collection = Nothing
                        Dim zmLXDgTsJs2 As Collection = Nothing
                        ' The pair layout is the same as in the previous case. Here, however,
                        ' PubModule.CGCondition is the bound zcHeight must exceed, and the value m
                        ' is passed on to CalcBoardCGModule instead.
                        GetItemAddValue(MemoryProperDataClass.CurType, CurType, "板面标高（m）", zmLXDgTsJs1, zmLXDgTsJs2)
                        Dim ishoulds As ArrayList = Nothing
                        Dim isBigger As ArrayList = Nothing
                        If GetUserDefineRule(CurProClass, CurType, ishoulds, isBigger) = True AndAlso zcHeight = zcHeightQD AndAlso upDowMode = upDowModeQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso methodValueCg.mode = methodValueCgQD.mode AndAlso methodValueMb.mode = methodValueMbQD.mode AndAlso methodValue.mode = methodValueQD.mode AndAlso waistSupportZHigh = waistSupportZLow Then
                            Dim tmpDZ As New Collection
                            If zmLXDgTsJs1.Count > 0 Then
                                For index As Integer = 1 To zmLXDgTsJs1.Count Step 2
                                    If tmpDZ.Contains(zmLXDgTsJs1(index)) Then
                                        qdResult = CType(tmpDZ(zmLXDgTsJs1(index)), CptLib.CalcResult).Copy()
                                        xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                    Else
                                        Dim m As Double = zmLXDgTsJs1(index) * 1000
                                        ' Example: CGCondition 3600, zcHeight 4000 and
                                        ' waistSupportZHigh 6000 give a computation. CGCondition
                                        ' goes where the previous case passes m, and m where that
                                        ' case passes waistSupportZHigh.
                                        If zcHeight > PubModule.CGCondition AndAlso zcHeight <= waistSupportZHigh AndAlso methodValue.mode <> "不计算" Then
                                            Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowMode, high1, gzLow, PubModule.CGCondition, m, zcHeight, ishoulds, methodValueCg.mode, methodValueMb.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, qdResult, sCommon)
                                        End If
                                        xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                        tmpDZ.Add(qdResult.Copy(), zmLXDgTsJs1(index))
                                    End If
                                Next
                            End If

                            If zmLXDgTsJs2.Count > 0 Then
                                For index As Integer = 1 To zmLXDgTsJs2.Count Step 2
                                    If tmpDZ.Contains(zmLXDgTsJs2(index)) Then
                                        curResult = CType(tmpDZ(zmLXDgTsJs2(index)), CptLib.CalcResult).Copy()
                                        xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                    Else
                                        Dim m As Double = zmLXDgTsJs2(index) * 1000
                                        ' Under this gate methodValue.mode equals
                                        ' methodValueQD.mode, so testing either gives the same
                                        ' outcome.
                                        If zcHeightQD > PubModule.CGCondition AndAlso zcHeightQD <= waistSupportZLow AndAlso methodValue.mode <> "不计算" Then
                                            Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowModeQD, high2, gzHigh, PubModule.CGCondition, m, zcHeightQD, isBigger, methodValueCgQD.mode, methodValueMbQD.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, curResult, sCommon)
                                        End If
                                        xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                        tmpDZ.Add(curResult.Copy(), zmLXDgTsJs2(index))
                                    End If
                                Next
                            End If

                            resultsIs.Add(xzDgXuanZhu, CurType)
                            resultsQd.Add(xzXuanZhu, CurType)
                            Continue For
                        End If

                        Dim tmpDZ1 As New Collection
                        If zmLXDgTsJs1.Count > 0 Then
                            For index As Integer = 1 To zmLXDgTsJs1.Count Step 2
                                If tmpDZ1.Contains(zmLXDgTsJs1(index)) Then
                                    qdResult = CType(tmpDZ1(zmLXDgTsJs1(index)), CptLib.CalcResult).Copy()
                                    xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                Else
                                    Dim m As Double = zmLXDgTsJs1(index) * 1000
                                    If zcHeight > PubModule.CGCondition AndAlso zcHeight <= waistSupportZHigh AndAlso methodValue.mode <> "不计算" Then
                                        Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowMode, high1, gzLow, PubModule.CGCondition, m, zcHeight, ishoulds, methodValueCg.mode, methodValueMb.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, qdResult, sCommon)
                                    End If
                                    xzDgXuanZhu.Add(qdResult.Copy(), zmLXDgTsJs1(index + 1))
                                    tmpDZ1.Add(qdResult.Copy(), zmLXDgTsJs1(index))
                                End If
                            Next
                        End If

                        Dim tmpDZ2 As New Collection
                        If zmLXDgTsJs2.Count > 0 Then
                            For index As Integer = 1 To zmLXDgTsJs2.Count Step 2
                                If tmpDZ2.Contains(zmLXDgTsJs2(index)) Then
                                    curResult = CType(tmpDZ2(zmLXDgTsJs2(index)), CptLib.CalcResult).Copy()
                                    xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                Else
                                    Dim m As Double = zmLXDgTsJs2(index) * 1000
                                    ' Outside the gate the QD side checks methodValueQD.mode and
                                    ' compares zcHeightQD with CGCondition. For example, with
                                    ' CGCondition 3600, a zcHeightQD of 3500 means the result is
                                    ' filed uncomputed.
                                    If zcHeightQD > PubModule.CGCondition AndAlso zcHeightQD <= waistSupportZLow AndAlso methodValueQD.mode <> "不计算" Then
                                        Me.CalcBoardCGModule(boardSolid, otherSolid, curEle, slabEdgeSolid, boardXS, length, perimeter, areaStr, bottomFaces, bottomArea, sideFaces, sideArea, holeSideFaces, holeSideArea, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, isCross, isStandard, upDowModeQD, high2, gzHigh, PubModule.CGCondition, m, zcHeightQD, isBigger, methodValueCgQD.mode, methodValueMbQD.mode, CurType, colGirderEndCross, jsjParam, jsjHoles, dgParam, curResult, sCommon)
                                    End If
                                    xzXuanZhu.Add(curResult.Copy(), zmLXDgTsJs2(index + 1))
                                    tmpDZ2.Add(curResult.Copy(), zmLXDgTsJs2(index))
                                End If
                            Next
                        End If
                        resultsIs.Add(xzDgXuanZhu, CurType)
                        resultsQd.Add(xzXuanZhu, CurType)
                        Continue For
                    Case "模板-钢筋合计图扣梁内面积（㎡）" '模板-钢筋合计图扣梁内面积（㎡）
                        If PubModule.isQDDERule Then
                            '定额规则                                    
                            Dim resultRule1 As ArrayList = Nothing
                            Dim resultRule2 As ArrayList = Nothing
                            ' CalcBoardGDArea takes only methodValue among the methods, so this
                            ' gate compares no modes. The pairs it compares are exactly those the
                            ' helper receives.
                            If GetUserDefineRule(CurProClass, CurType, resultRule1, resultRule2) = True AndAlso zcHeight = zcHeightQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso waistSupportZHigh = waistSupportZLow AndAlso wallUnderPileLow = wallUnderPileHigh Then
                                CalcBoardGDArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, resultRule1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, waistSupportZHigh, wallUnderPileLow, methodValue, curResult, CurType)

                                resultsIs.Add(curResult, CurType)
                                ' curResult alone is filed in both collections; qdResult is not
                                ' touched on this path.
                                resultsQd.Add(curResult, CurType)
                                Continue For
                            Else
                                CalcBoardGDArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, resultRule1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, waistSupportZHigh, wallUnderPileLow, methodValue, curResult, CurType)
                                CalcBoardGDArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeightQD, resultRule2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, waistSupportZLow, wallUnderPileHigh, methodValueQD, qdResult, CurType)

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        End If
                        Continue For
                    Case "模板按墙-剪力墙、电梯井、集水井面积（㎡）"
                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""

                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing
                            Dim totalRemark1 As String = "", totalRemark2 As String = ""

                            GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, radius, totalRemark1, totalRemark2)

                            ' This is the only case gated on the K waist-support pair.
                            ' CalcBoardGDCGArea receives waistSupportKHigh on the Is side, or
                            ' waistSupportKLow on the QD side, just after CurType, with sCommon
                            ' last.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso zcHeight = zcHeightQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso methodValue.mode = methodValueQD.mode AndAlso methodValueMb.mode = methodValueMbQD.mode AndAlso methodValueCg.mode = methodValueCgQD.mode AndAlso upDowMode = upDowModeQD AndAlso wallUnderPileLow = wallUnderPileHigh AndAlso waistSupportKHigh = waistSupportKLow Then
                                CalcBoardGDCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, wallUnderPileLow, methodValue, methodValueMb, methodValueCg, upDowMode, curResult, CurType, waistSupportKHigh, sCommon)

                                qdResult.col3DCheckAddContent = curResult.col3DCheckAddContent
                                qdResult.col3DCheckDedContent = curResult.col3DCheckDedContent

                                qdResult.remark = totalRemark2 & curResult.remark
                                curResult.remark = totalRemark1 & curResult.remark

                                qdResult.formula = curResult.formula
                                qdResult.result = curResult.result

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                                Continue For
                            Else
                                CalcBoardGDCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, wallUnderPileLow, methodValue, methodValueMb, methodValueCg, upDowMode, curResult, CurType, waistSupportKHigh, sCommon)
                                CalcBoardGDCGArea(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeightQD, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, wallUnderPileHigh, methodValueQD, methodValueMbQD, methodValueCgQD, upDowModeQD, qdResult, CurType, waistSupportKLow, sCommon)

                                curResult.remark = totalRemark1 & curResult.remark
                                qdResult.remark = totalRemark2 & qdResult.remark
                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        End If
                        Continue For
                    Case "面积(投影)(㎡)" '面积(投影)(㎡)
                        ' Only Floor elements get the arc handling; other elements take the plain
                        ' route.
                        If Not TypeOf curEle Is Floor Then
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                            AddResult(resultsIs, resultsQd, curResult, CurType)
                            Continue For
                        End If

                        Dim hasArc As Boolean = False
                        Dim arcLength As Double = 0
                        ' A union outline with no parts skips the type entirely, filing no result.
                        ' Parts are read 1-based, and only ArcBlock parts contribute their
                        ' CalcLen.
                        If TypeOf CurGraphy Is CadLib.UnionBlock Then
                            If DirectCast(CurGraphy, CadLib.UnionBlock).data.Count = 0 Then
                                Continue For
                            End If
                            For i As Integer = 1 To DirectCast(CurGraphy, CadLib.UnionBlock).data.Count
                                If TypeOf DirectCast(CurGraphy, CadLib.UnionBlock).data(i) Is CadLib.ArcBlock Then
                                    arcLength += DirectCast(DirectCast(CurGraphy, CadLib.UnionBlock).data(i), CadLib.ArcBlock).CalcLen
                                    hasArc = True
                                End If
                            Next
                        End If

                        ' The result is replaced by the total arc length divided by 1000 only
                        ' under a user-defined rule and only when at least one arc exists. For
                        ' example, arcs of 1500 and 2500 give 4000 and a result of 4. Otherwise
                        ' the result stays as initialised.
                        If PubModule.IsUserDefineRule Then
                            If hasArc Then
                                curResult.formula = CTDbl(arcLength / 1000)
                                curResult.result = arcLength / 1000
                            End If
                        End If

                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "立模面积（㎡）" '立模面积（㎡）
                        Dim moban2 As Double = 0
                        If TypeOf curEle Is Floor OrElse TypeOf curEle Is Ceiling OrElse TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                            ' In this case moban2 is read only by the roof branch, which divides
                            ' it by the roof thickness.
                            moban2 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                        End If
                        Dim roofThick As Double = 0

                        If Me.isBoardAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curResult.remark += "板面高" & CTDbl(zcHeight) & "…"
                        End If

                        If Me.isBoardAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            qdResult.remark += "板面高" & CTDbl(zcHeightQD) & "…"
                        End If

                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""
                        Dim isNothingCondition As Boolean = IsRemarkConditionNothing(Me.floorParam.calcCondition, condition, condition2)
                        Dim floorHeight As Double = UpHeight - zcDownHeight
                        Dim curPly = boardPly

                        ' The board takes the plain route when zcHeight exceeds waistSupportZHigh,
                        ' or when it does not but boardPly exceeds wallUnderPileLow. Example with
                        ' limits 4500 and 180: zcHeight 5000 stops here, as does zcHeight 3000
                        ' with boardPly 200, while zcHeight 3000 with boardPly 120 continues. If
                        ' both limits are still at their scaled Integer.MaxValue, every board
                        ' continues.
                        If zcHeight > waistSupportZHigh OrElse (zcHeight <= waistSupportZHigh AndAlso boardPly > wallUnderPileLow) Then
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                            AddResult(resultsIs, resultsQd, curResult, CurType)
                            Continue For
                        End If

                        ' When calcCondition has no '高于{}m' entry, an empty remark condition or a
                        ' flat board (radius = 0) stops here with the plain route. Only a sloped
                        ' board with some other condition goes on.
                        If Not Me.floorParam.calcCondition.Contains("高于{}m") Then
                            If isNothingCondition Then
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                            If radius = 0 Then
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        ' GetBigBiasInstanceRemark appends the slope remark to curResult.remark
                        ' and reports whether it applied. If it did not apply, then with no
                        ' condition only a flat board stops and a sloped one continues, and with a
                        ' condition the board stops in every case.
                        If Not GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, radius, curResult.remark) Then
                            If isNothingCondition Then
                                If radius = 0 Then
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        ' This two-argument overload returns the neighbour names that this type's
                        ' user rule deducts, and each name enables one collection below.
                        ' ArrayList.Contains compares whole entries, so '墙' is enabled only by an
                        ' entry exactly equal to it, not by '墙柱'.
                        Dim ruleList As ArrayList = GetUserDefineRule(CurProClass, CurType)
                        Dim interElem As New BoardClass.BoardInterElem
                        Dim hasZM As Boolean = False
                        Dim kPoles As Collection = Nothing
                        Dim qPoles As Collection = Nothing
                        Dim lGirders As Collection = Nothing
                        Dim cGirders As Collection = Nothing
                        Dim kGirders As Collection = Nothing
                        Dim dGirders As Collection = Nothing
                        Dim hasJSJ As Boolean = False
                        ' jsjHoles is the default input. Naming '集水井' switches it to jsjParam and
                        ' also sets colJSJ for the intersection tests.
                        Dim jsjCol As Collection = jsjHoles
                        Dim dgCol As Collection = Nothing
                        Dim hasHole As Boolean = False
                        Dim hasHoleSide As Boolean = False
                        Dim hasSide As Boolean = False
                        Dim hasGirder As Boolean = False
                        If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                            If ruleList.Contains("框柱") Then
                                kPoles = colKPole
                            End If
                            If ruleList.Contains("墙柱") Then
                                qPoles = colQPole
                            End If
                            ' The '砖模' collection is filtered down to the elements intersecting
                            ' the board. Any hit sets hasZM, which forces the face-based path.
                            If ruleList.Contains("砖模") Then
                                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                    hasZM = True
                                End If
                            End If
                            If ruleList.Contains("后浇带") Then
                                interElem.colInterHJD = colHJD
                            End If
                            If ruleList.Contains("板") Then
                                interElem.colInterBoard = colFloor
                                interElem.colInterBoard1 = colCrossBoard1
                                interElem.colInterBoard2 = colCrossBoard2
                            End If
                            If ruleList.Contains("洞口") Then
                                hasHole = True
                            End If
                            If ruleList.Contains("墙") Then
                                interElem.colInterTWall = colTwall
                            End If
                            If ruleList.Contains("连梁") Then
                                lGirders = colLGirder
                                hasGirder = True
                            End If
                            If ruleList.Contains("次梁") Then
                                cGirders = colCGirder
                                hasGirder = True
                            End If
                            If ruleList.Contains("框梁") Then
                                kGirders = colKGirder
                                hasGirder = True
                            End If
                            If ruleList.Contains("地梁") Then
                                dGirders = colDGirder
                                hasGirder = True
                            End If
                            If ruleList.Contains("洞侧") Then
                                hasHoleSide = True
                            End If
                            If ruleList.Contains("板侧") Then
                                hasSide = True
                            End If
                            If ruleList.Contains("栏板") Then
                                interElem.colInterLJY = colLJY
                            End If
                            If ruleList.Contains("集水井") Then
                                hasJSJ = True
                                jsjCol = jsjParam
                                interElem.colInterJsj = colJSJ
                            End If
                            If ruleList.Contains("电梯井") Then
                                dgCol = dgParam
                                interElem.colInterDG = colDG
                            End If
                            ' Poles merge colKPole and colQPole. colInterGirder goes through
                            ' AddTwoCollection twice: once for lGirders with cGirders and once for
                            ' kGirders with dGirders.
                            AddTwoCollection(kPoles, qPoles, interElem.colInterPole)
                            AddTwoCollection(lGirders, cGirders, interElem.colInterGirder)
                            AddTwoCollection(kGirders, dGirders, interElem.colInterGirder)
                        End If

                        ' The fast path applies to a standard board with no '砖模' hit and a factor
                        ' within 0.0001 of 1. It prices the board from its plan area minus
                        ' deduction areas; every other board goes to the face-based path.
                        If isStandard AndAlso Not hasZM AndAlso Math.Abs(boardXS - 1) < 0.0001 Then
                            Dim dedCol As Collection = Nothing
                            ' high1 is scaled by 1,000,000 to match the square-millimetre areas of
                            ' this path. dedCol is then handed on to the hole, girder and overlap
                            ' calls through allDedCol.
                            poleArea = GetPoleArea(interElem.colInterPole, CurGraphy, pcSupportGraphy, high1 * 1000 * 1000, colZDYFloor, dedCol, mResult)
                            hjdArea = CalcHJDArea1(interElem.colInterHJD, CurGraphy, pcSupportGraphy, dedCol, Nothing, mResult)
                            Dim sideFormula As String = ""
                            Dim sideFormula2 As String = ""
                            Dim sideArea2 As Double = 0
                            If hasSide Then
                                ' Side area is counted only when '板侧' is named. sideFormula shows
                                ' perimeter × thickness minus the text GetBoardSideArea wrote into
                                ' mTotalCalcStr. For example, length 18000 and boardPly 120 show
                                ' '+周长18×0.12-(...)'.
                                sideArea2 = GetBoardSideArea(curEle, interElem.colInterGirder, boardXS, interElem.colInterBoard, interElem.colInterPole, interElem.colInterTWall, interElem.colInterHJD, interElem.colInterSlabEdge, mTotalCalcStr, sideFormula2, mResult, interElem.colInterYZZ)
                                sideFormula = "+周长" & CTDbl(length / 1000) & "×" & CTDbl(boardPly / 1000) & "-(" & mTotalCalcStr & ")"
                            End If
                            Dim girderCol As Collection = Nothing
                            If hasHole Then
                                wallHoleAreaStr1 = ""
                                board1KdVol = 0
                                ' GetBoardHoleArea returns the hole area, measured against the
                                ' gzLow limit, and also receives board1KdVol, reset to 0 just
                                ' before. board1ZdVol is whatever board1KdVol holds after the
                                ' call, times Ply.
                                board1KdVolQD = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, gzLow, CurGraphy, dedCol, wallHoleAreaStr1, board1KdVol)
                                board1ZdVol = CTDbl(board1KdVol * Ply)
                            End If
                            CalcGirderAndTWallArea(interElem.colInterGirder, interElem.colInterTWall, interElem.colInterLJY, interElem.colInterSlabEdge, jsjCol, dgCol, hasGirder, dedCol, boardXS, colGirderEndCross, girderDedArea, tWallDedArea, ljyDedArea, slabEdgeDedArea, jsjDedArea, dgDedArea, girderCol, mResult)
                            ' Girder deductions count only when a girder rule is named and at
                            ' least one girder was merged. Because of OrElse, Count is read only
                            ' when hasGirder is True.
                            If Not hasGirder OrElse interElem.colInterGirder.Count = 0 Then
                                girderDedArea = 0
                            End If
                            Dim allDedCol As Collection = Nothing
                            AddTwoCollection(dedCol, girderCol, allDedCol)
                            If Not hasHoleSide Then
                                wallHoleAreaStr1 = ""
                                board1ZdVol = 0
                            End If
                            ' Without a '集水井' rule, the jsj deduction is moved into the hole
                            ' figure and then zeroed. It counts only if the combined figure passes
                            ' the gzLow limit below. Example: hole 200,000 plus 300,000 with gzLow
                            ' 0.4 gives 500,000 > 400,000, so both are deducted once.
                            If Not hasJSJ Then
                                board1KdVolQD += jsjDedArea
                                jsjDedArea = 0
                            End If
                            ' The overlap with other boards is measured after allDedCol is
                            ' assembled, so everything already deducted is passed in with it.
                            boardOverArea = GetBoardOverVolByEntity(curEle, CurGraphy, interElem.colInterBoard, allDedCol, False, 0, 0, mResult)
                            Dim isOtherBoard As Boolean = False
                            If Not TypeOf curEle Is Floor Then
                                isOtherBoard = True
                                ' Roof area is recovered as volume divided by thickness: moban2 of
                                ' 3 m³ with a thickness of 0.15 m gives 20 ㎡. The thickness
                                ' parameter is in feet, and × 0.3048 gives metres.
                                If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                                    roofThick = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                                    Dim roofArea As Double = moban2 / roofThick
                                    curResult.formula = "面积:" & CTDbl(roofArea)
                                    curResult.result = roofArea
                                Else
                                    ' Other non-floor hosts use the surface area of the extracted
                                    ' solid, in square feet × 0.3048², as their area.
                                    Dim surfaceArea As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                                    curResult.formula = "面积:" & CTDbl(surfaceArea)
                                    curResult.result = surfaceArea
                                End If
                            End If
                            If TypeOf curEle Is Floor Then
                                If isCross Then
                                    ' A floor with isCross uses the element's computed area, in
                                    ' square feet × 0.3048², and is flagged like the other hosts,
                                    ' so the deduction formulas below are skipped.
                                    Dim floorArea As Double = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                                    curResult.formula = "面积:" & CTDbl(floorArea)
                                    curResult.result = floorArea
                                    isOtherBoard = True
                                End If
                            End If
                            If Not isOtherBoard Then
                                ' The hole figure is deducted only above gzLow × 1,000,000;
                                ' otherwise the formula omits '-洞' and the result ignores it. For
                                ' example, gzLow 0.3 gives 300,000, so a 250,000 hole stays in the
                                ' area.
                                If board1KdVolQD > gzLow * 1000 * 1000 Then
                                    ' Flat boards show sideFormula. Sloped boards show
                                    ' wallHoleAreaStr1 before the slope factor and sideFormula2
                                    ' last. Only the text differs between the two; the result
                                    ' expression is the same for both.
                                    If Math.Abs(boardXS - 1) < 0.00001 Then
                                        curResult.formula = "板面积:" & areaStr & "-洞" & CTDbl(board1KdVolQD / 1000 / 1000) & "-重叠板" & CTDbl(boardOverArea / 1000 / 1000) & "-柱" & CTDbl(poleArea / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & "-梁" & CTDbl(girderDedArea / 1000 / 1000) & "-墙" & CTDbl(tWallDedArea / 1000 / 1000) & "-集水井" & CTDbl(jsjDedArea / 1000 / 1000) & "-电梯井" & CTDbl(dgDedArea / 1000 / 1000) & "-栏板" & CTDbl(ljyDedArea / 1000 / 1000) & "-板边" & CTDbl(slabEdgeDedArea / 1000 / 1000) & sideFormula & wallHoleAreaStr1
                                    Else
                                        curResult.formula = "水平面积:" & areaStr & "-洞" & CTDbl(board1KdVolQD / 1000 / 1000) & "-重叠板" & CTDbl(boardOverArea / 1000 / 1000) & "-柱" & CTDbl(poleArea / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & "-梁" & CTDbl(girderDedArea / 1000 / 1000) & "-墙" & CTDbl(tWallDedArea / 1000 / 1000) & "-集水井" & CTDbl(jsjDedArea / 1000 / 1000) & "-电梯井" & CTDbl(dgDedArea / 1000 / 1000) & "-栏板" & CTDbl(ljyDedArea / 1000 / 1000) & "-板边" & CTDbl(slabEdgeDedArea / 1000 / 1000) & wallHoleAreaStr1 & "×坡度系数" & CTDbl(boardXS) & sideFormula2
                                    End If
                                    ' Example: area 20,000,000, poles 400,000, girders 1,000,000,
                                    ' hole 500,000 above the limit, everything else 0, boardXS 1
                                    ' and no side area. That gives (20,000,000 − 1,900,000) /
                                    ' 1,000,000 = 18.1. sideArea2 is added after the slope factor,
                                    ' so the factor does not scale it.
                                    curResult.result = (perimeter - board1KdVolQD - hjdArea - poleArea - girderDedArea - boardOverArea - tWallDedArea - jsjDedArea - slabEdgeDedArea - dgDedArea - ljyDedArea + board1ZdVol) * boardXS / 1000 / 1000 + sideArea2 / 1000 / 1000
                                Else
                                    If Math.Abs(boardXS - 1) < 0.00001 Then
                                        curResult.formula = "板面积:" & areaStr & "-重叠板" & CTDbl(boardOverArea / 1000 / 1000) & "-柱" & CTDbl(poleArea / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & "-梁" & CTDbl(girderDedArea / 1000 / 1000) & "-墙体" & CTDbl(tWallDedArea / 1000 / 1000) & "-集水井" & CTDbl(jsjDedArea / 1000 / 1000) & "-电梯井" & CTDbl(dgDedArea / 1000 / 1000) & "-栏板" & CTDbl(ljyDedArea / 1000 / 1000) & "-板边" & CTDbl(slabEdgeDedArea / 1000 / 1000) & sideFormula & wallHoleAreaStr1
                                    Else
                                        curResult.formula = "水平面积:" & areaStr & "-重叠板" & CTDbl(boardOverArea / 1000 / 1000) & "-柱" & CTDbl(poleArea / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & "-梁" & CTDbl(girderDedArea / 1000 / 1000) & "-墙体" & CTDbl(tWallDedArea / 1000 / 1000) & "-集水井" & CTDbl(jsjDedArea / 1000 / 1000) & "-电梯井" & CTDbl(dgDedArea / 1000 / 1000) & "-栏板" & CTDbl(ljyDedArea / 1000 / 1000) & "-板边" & CTDbl(slabEdgeDedArea / 1000 / 1000) & wallHoleAreaStr1 & "×坡度系数" & CTDbl(boardXS) & sideFormula2
                                    End If
                                    curResult.result = (perimeter - poleArea - hjdArea - girderDedArea - boardOverArea - tWallDedArea - jsjDedArea - slabEdgeDedArea - dgDedArea - ljyDedArea + board1ZdVol) * boardXS / 1000 / 1000 + sideArea2 / 1000 / 1000
                                End If
                            End If
                        Else
                            ' Face-based path: bottom faces are always included, and side and
                            ' hole-side faces only when their rule names appear.
                            ' GetIntersectModule then measures each neighbour category's overlap
                            ' on those faces.
                            Dim faces As New List(Of Face)
                            faces.AddRange(bottomFaces)
                            If hasSide Then
                                faces.AddRange(sideFaces)
                            End If
                            If hasHoleSide Then
                                faces.AddRange(holeSideFaces)
                            End If
                            Dim moduleInfo As BoardClass.BoardModuleInfo = GetIntersectModule(curEle, faces, interElem, mResult, CurType)
                            curResult.formula = "底模:" & CTDbl(bottomArea)
                            ' bottomArea, sideArea and holeSideArea are used as IsStanderBoard
                            ' returned them, without the /1000/1000 of the fast path. The
                            ' moduleInfo figures are subtracted on the same footing.
                            curResult.result = bottomArea
                            If hasSide Then
                                curResult.formula &= "+侧模" & CTDbl(sideArea)
                                curResult.result += sideArea
                            End If
                            If hasHoleSide Then
                                curResult.formula &= "+洞侧模" & CTDbl(holeSideArea)
                                curResult.result += holeSideArea
                            End If
                            curResult.formula &= "-砖模" & CTDbl(moduleInfo.interZMModule) & "-柱模" & CTDbl(moduleInfo.interPoleModule) & "-后浇带模" & CTDbl(moduleInfo.interHJDModule) & "-墙模" & CTDbl(moduleInfo.interTWallModule) & "-梁" & CTDbl(moduleInfo.interGirderModule) & "-集水井" & CTDbl(moduleInfo.interJSJModule) & "-电梯井" & CTDbl(moduleInfo.interDGModule) & "-栏板" & CTDbl(moduleInfo.interLJYModule) & "-板边" & CTDbl(moduleInfo.interSlabEdgeModule) & "-板" & CTDbl(moduleInfo.interBoardModule)
                            ' The subtraction lists the same ten moduleInfo fields, in one sum,
                            ' that the text above shows, so the text and the result stay in step.
                            curResult.result -= (moduleInfo.interZMModule + moduleInfo.interPoleModule + moduleInfo.interHJDModule + moduleInfo.interTWallModule + moduleInfo.interGirderModule + moduleInfo.interJSJModule + moduleInfo.interDGModule + moduleInfo.interLJYModule + moduleInfo.interSlabEdgeModule + moduleInfo.interBoardModule)
                        End If
                        Dim checkFaces As New List(Of Face)
                        checkFaces.AddRange(bottomFaces)
                        If hasSide Then
                            checkFaces.AddRange(sideFaces)
                        End If
                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(bottomFaces, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                        ' Bottom faces are checked through the face overload of
                        ' GetDedectionsCheckContent. Side and hole-side faces go to
                        ' GetSideFaceCheckContent together with the two rule flags.
                        GetSideFaceCheckContent(hasSide, hasHoleSide, sideFaces, holeSideFaces, curResult)
                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "混凝土体积（m³）"
                        AddTQDRemark(lightTrough, tuQiangDistance, cptContentIsMs, cptContent, curResult, qdResult)
                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""
                        ' The gate without '高于{}m' differs from the one in '立模面积（㎡）'. With an
                        ' empty condition only a flat board stops, and with any other condition
                        ' every board stops, so only a sloped board with no condition goes on.
                        Dim isNothingCondition As Boolean = IsRemarkConditionNothing(Me.floorParam.calcCondition, condition, condition2)

                        If Not Me.floorParam.calcCondition.Contains("高于{}m") Then
                            If isNothingCondition Then
                                If radius = 0 Then
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        If Not GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, radius, curResult.remark) Then
                            If isNothingCondition Then
                                If radius = 0 Then
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        ' Without a user-defined rule, the volume is left as initialised and only
                        ' the check content is added before filing.
                        If PubModule.IsUserDefineRule Then
                            Dim ruleList As ArrayList = GetUserDefineRule(CurProClass, CurType)
                            Dim interElem As New BoardClass.BoardInterElem
                            Dim hasInter As Boolean = False
                            Dim kPoles As Collection = Nothing
                            Dim qPoles As Collection = Nothing
                            Dim lGirders As Collection = Nothing
                            Dim cGirders As Collection = Nothing
                            Dim kGirders As Collection = Nothing
                            Dim dGirders As Collection = Nothing
                            Dim hasJSJ As Boolean = False
                            Dim jsjCol As Collection = jsjHoles
                            Dim dgCol As Collection = Nothing
                            Dim hasHole As Boolean = False
                            Dim hasGirder As Boolean = False
                            If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                                If ruleList.Contains("框柱") Then
                                    kPoles = colKPole
                                End If
                                If ruleList.Contains("墙柱") Then
                                    qPoles = colQPole
                                End If
                                ' Here '线条' hits count as intersections as well. A hit from either
                                ' '线条' or '砖模' elements forces the solid-based path.
                                If ruleList.Contains("线条") Then
                                    interElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                                    If interElem.colInterXG IsNot Nothing AndAlso interElem.colInterXG.Count > 0 Then
                                        hasInter = True
                                    End If
                                End If
                                If ruleList.Contains("砖模") Then
                                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                        hasInter = True
                                    End If
                                End If
                                If ruleList.Contains("后浇带") Then
                                    interElem.colInterHJD = colHJD
                                End If
                                If ruleList.Contains("板") Then
                                    interElem.colInterBoard = colFloor
                                    interElem.colInterBoard1 = colCrossBoard1
                                    interElem.colInterBoard2 = colCrossBoard2
                                End If
                                If ruleList.Contains("洞口") Then
                                    hasHole = True
                                End If
                                If ruleList.Contains("墙") Then
                                    interElem.colInterTWall = colTwall
                                End If
                                If ruleList.Contains("连梁") Then
                                    lGirders = colLGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("次梁") Then
                                    cGirders = colCGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("框梁") Then
                                    kGirders = colKGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("地梁") Then
                                    dGirders = colDGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("集水井") Then
                                    hasJSJ = True
                                    jsjCol = jsjParam
                                    interElem.colInterJsj = colJSJ
                                End If
                                If ruleList.Contains("电梯井") Then
                                    dgCol = dgParam
                                    interElem.colInterDG = colDG
                                End If
                                AddTwoCollection(kPoles, qPoles, interElem.colInterPole)
                                AddTwoCollection(lGirders, cGirders, interElem.colInterGirder)
                                AddTwoCollection(kGirders, dGirders, interElem.colInterGirder)
                            End If

                            ' The fast-path tolerance here is 0.00001, tighter than the 0.0001
                            ' used in '立模面积（㎡）'.
                            If isStandard AndAlso Not hasInter AndAlso Math.Abs(boardXS - 1) < 0.00001 Then
                                Dim dedCol As Collection = Nothing
                                ' Here the pole limit is highDG1 × 1,000,000 and holes are
                                ' measured against kbzHigh. GetBoardHoleArea receives Nothing and
                                ' 0 in place of the text and value arguments used in the formwork
                                ' case.
                                poleAreaQD = GetPoleArea(interElem.colInterPole, CurGraphy, pcSupportGraphy, highDG1 * 1000 * 1000, colZMFloor, dedCol, mResult)
                                hjdArea = CalcHJDArea1(interElem.colInterHJD, CurGraphy, pcSupportGraphy, dedCol, Nothing, mResult)
                                If hasHole Then
                                    board1ZdVolQD = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, kbzHigh, CurGraphy, dedCol, Nothing, 0)
                                End If
                                Dim girderCol As Collection = Nothing
                                CalcGirderAndTWallVol(interElem.colInterGirder, interElem.colInterTWall, Nothing, jsjCol, dgCol, hasGirder, dedCol, boardXS, colGirderEndCross, girderVol, tWallVol, 0, jsjVol, dgVol, girderCol, mResult)
                                If Not hasGirder OrElse interElem.colInterGirder.Count = 0 Then
                                    girderDedArea = 0
                                End If
                                Dim allDedCol As Collection = Nothing
                                AddTwoCollection(dedCol, girderCol, allDedCol)
                                If Not hasJSJ Then
                                    ' Without a '集水井' rule, the jsj volume becomes an equivalent
                                    ' area by dividing by Ply and is added to the holes. For
                                    ' example, 300,000,000 with Ply 150 adds 2,000,000.
                                    board1ZdVolQD += jsjVol / Ply
                                    jsjVol = 0
                                End If
                                GetBoardOverVolByEntity(curEle, CurGraphy, interElem.colInterBoard, allDedCol, False, 0, boardOverVol, mResult)
                                ' Non-floor hosts and floors with isCross take the computed
                                ' volume, in cubic feet × 0.3048³, are filed, and skip the formula
                                ' below.
                                If Not TypeOf curEle Is Floor OrElse isCross Then
                                    Dim hostVol As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                                    curResult.formula = "体积:" & CTDbl(hostVol)
                                    curResult.result = hostVol
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                                ' Holes below kbzHigh × 1,000,000 stay in the volume. For example,
                                ' kbzHigh 0.3 zeroes the deduction for a 250,000 hole.
                                If board1ZdVolQD < kbzHigh * 1000 * 1000 Then
                                    board1ZdVolQD = 0
                                End If
                                If Math.Abs(boardXS - 1) < 0.00001 Then
                                    curResult.formula = "水平面积:" & areaStr & "-洞" & CTDbl(board1ZdVolQD / 1000 / 1000) & "-柱" & CTDbl(poleAreaQD / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & ")×板厚" & CTDbl(Ply / 1000) & "-墙" & CTDbl(tWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(girderVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(jsjVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(dgVol / 1000 / 1000 / 1000) & "-重叠体积" & CTDbl(boardOverVol / 1000 / 1000 / 1000)
                                Else
                                    curResult.formula = "斜板面积:" & areaStr & "-洞" & CTDbl(board1ZdVolQD / 1000 / 1000) & "-柱" & CTDbl(poleAreaQD / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & ")×板厚" & CTDbl(Ply / 1000) & "-墙" & CTDbl(tWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(girderVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(jsjVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(dgVol / 1000 / 1000 / 1000) & "-重叠体积" & CTDbl(boardOverVol / 1000 / 1000 / 1000) & "×坡度系数" & CTDbl(boardXS)
                                End If
                                ' Area terms are multiplied by Ply before the volume deductions
                                ' are taken; the slope factor and division by 10⁹ then give m³.
                                ' Example: (20,000,000 − 0) × 120 = 2.4×10⁹; less a girder volume
                                ' of 1×10⁸, × 1 / 10⁹ gives 2.3.
                                curResult.result = ((perimeter - board1ZdVolQD - poleAreaQD - hjdArea) * Ply - tWallVol - girderVol - jsjVol - dgVol - boardOverVol) * boardXS / 1000 / 1000 / 1000
                            Else
                                ' Solid-based path: GetBoardSubVol measures each neighbour's
                                ' overlap with boardSolid. The starting value is area × thickness
                                ' × slope for a standard board, or boardVolume as IsStanderBoard
                                ' returned it otherwise.
                                Dim volInfo As BoardClass.BoardVolInfo = GetBoardSubVol(boardSolid, interElem, mResult, CurType)
                                If isStandard Then
                                    If Math.Abs(boardXS - 1) < 0.00001 Then
                                        curResult.formula = "板面积:" & areaStr & "×板厚" & CTDbl(Ply / 1000)
                                    Else
                                        curResult.formula = "板面积:" & areaStr & "×板厚" & CTDbl(Ply / 1000) & "×坡度" & CTDbl(boardXS)
                                    End If
                                    ' Example: 20,000,000 × 120 × 1.2 / 10⁹ = 2.88.
                                    curResult.result = perimeter * Ply * boardXS / 1000 / 1000 / 1000
                                Else
                                    curResult.formula = "体积:" & CTDbl(boardVolume)
                                    curResult.result = boardVolume
                                End If
                                curResult.formula &= "-线条" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) & "-砖模" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) & "-柱模" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) & "-墙模" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) & "-板" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(volInfo.interDGVol / 1000 / 1000 / 1000)
                                ' Every overlap volume is divided by 10⁹ before subtraction, the
                                ' same conversion applied to the area × Ply term.
                                curResult.result -= (volInfo.interXGVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.interTWallVol + volInfo.interGirderVol + volInfo.interBoardVol + volInfo.interJSJVol + volInfo.interDGVol) / 1000 / 1000 / 1000
                            End If
                        End If
                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "混凝土计入模板（m³）"
                        ' This type combines the height and thickness gates of '立模面积（㎡）' with the
                        ' volume calculation of '混凝土体积（m³）'. Its height remark is written for the
                        ' Is side only.
                        If Me.isBoardAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curResult.remark += "板面高" & CTDbl(zcHeight) & "…"
                        End If
                        Dim condition As String = "高于{}m"
                        Dim condition2 As String = ""
                        Dim isNothingCondition As Boolean = IsRemarkConditionNothing(Me.floorParam.calcCondition, condition, condition2)
                        Dim floorHeight As Double = UpHeight - zcDownHeight
                        Dim curPly = boardPly

                        ' Example with waistSupportZHigh 4500 and wallUnderPileLow 150, board at
                        ' zcHeight 3000: a 160 thick board stops here with the plain route, while
                        ' a 120 thick one continues.
                        If zcHeight > waistSupportZHigh OrElse (zcHeight <= waistSupportZHigh AndAlso boardPly > wallUnderPileLow) Then
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                            AddResult(resultsIs, resultsQd, curResult, CurType)
                            Continue For
                        End If

                        If Not Me.floorParam.calcCondition.Contains("高于{}m") Then
                            If isNothingCondition Then
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                            If radius = 0 Then
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        If Not GetBigBiasInstanceRemark(condition, condition2, Me.floorParam.calcCondition, radius, curResult.remark) Then
                            If isNothingCondition Then
                                If radius = 0 Then
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                AddResult(resultsIs, resultsQd, curResult, CurType)
                                Continue For
                            End If
                        End If

                        If PubModule.IsUserDefineRule Then
                            Dim ruleList As ArrayList = GetUserDefineRule(CurProClass, CurType)
                            Dim interElem As New BoardClass.BoardInterElem
                            Dim hasInter As Boolean = False
                            Dim kPoles As Collection = Nothing
                            Dim qPoles As Collection = Nothing
                            Dim lGirders As Collection = Nothing
                            Dim cGirders As Collection = Nothing
                            Dim kGirders As Collection = Nothing
                            Dim dGirders As Collection = Nothing
                            Dim hasJSJ As Boolean = False
                            Dim jsjCol As Collection = jsjHoles
                            Dim dgCol As Collection = Nothing
                            Dim hasHole As Boolean = False
                            Dim hasGirder As Boolean = False
                            If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                                If ruleList.Contains("框柱") Then
                                    kPoles = colKPole
                                End If
                                If ruleList.Contains("墙柱") Then
                                    qPoles = colQPole
                                End If
                                If ruleList.Contains("线条") Then
                                    interElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                                    If interElem.colInterXG IsNot Nothing AndAlso interElem.colInterXG.Count > 0 Then
                                        hasInter = True
                                    End If
                                End If
                                If ruleList.Contains("砖模") Then
                                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                        hasInter = True
                                    End If
                                End If
                                If ruleList.Contains("后浇带") Then
                                    interElem.colInterHJD = colHJD
                                End If
                                If ruleList.Contains("板") Then
                                    interElem.colInterBoard = colFloor
                                    interElem.colInterBoard1 = colCrossBoard1
                                    interElem.colInterBoard2 = colCrossBoard2
                                End If
                                If ruleList.Contains("洞口") Then
                                    hasHole = True
                                End If
                                If ruleList.Contains("墙") Then
                                    interElem.colInterTWall = colTwall
                                End If
                                If ruleList.Contains("连梁") Then
                                    lGirders = colLGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("次梁") Then
                                    cGirders = colCGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("框梁") Then
                                    kGirders = colKGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("地梁") Then
                                    dGirders = colDGirder
                                    hasGirder = True
                                End If
                                If ruleList.Contains("集水井") Then
                                    hasJSJ = True
                                    jsjCol = jsjParam
                                    interElem.colInterJsj = colJSJ
                                End If
                                If ruleList.Contains("电梯井") Then
                                    dgCol = dgParam
                                    interElem.colInterDG = colDG
                                End If
                                AddTwoCollection(kPoles, qPoles, interElem.colInterPole)
                                AddTwoCollection(lGirders, cGirders, interElem.colInterGirder)
                                AddTwoCollection(kGirders, dGirders, interElem.colInterGirder)
                            End If

                            If isStandard AndAlso Not hasInter AndAlso Math.Abs(boardXS - 1) < 0.00001 Then
                                Dim dedCol As Collection = Nothing
                                ' Unlike '混凝土体积（m³）', poles here use the high1 limit and holes the
                                ' gzLow limit, with the same 1,000,000 scaling.
                                poleAreaQD = GetPoleArea(interElem.colInterPole, CurGraphy, pcSupportGraphy, high1 * 1000 * 1000, colZMFloor, dedCol, mResult)
                                hjdArea = CalcHJDArea1(interElem.colInterHJD, CurGraphy, pcSupportGraphy, dedCol, Nothing, mResult)
                                Dim girderCol As Collection = Nothing
                                If hasHole Then
                                    board1ZdVolQD = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, gzLow, CurGraphy, dedCol, Nothing, 0)
                                End If
                                CalcGirderAndTWallVol(interElem.colInterGirder, interElem.colInterTWall, Nothing, jsjCol, dgCol, hasGirder, dedCol, boardXS, colGirderEndCross, girderVol, tWallVol, 0, jsjVol, dgVol, girderCol, mResult)
                                If Not hasGirder OrElse interElem.colInterGirder.Count = 0 Then
                                    girderDedArea = 0
                                End If
                                Dim allDedCol As Collection = Nothing
                                AddTwoCollection(dedCol, girderCol, allDedCol)
                                If Not hasJSJ Then
                                    board1ZdVolQD += jsjVol / Ply
                                    jsjVol = 0
                                End If
                                GetBoardOverVolByEntity(curEle, CurGraphy, interElem.colInterBoard, allDedCol, False, 0, boardOverVol, mResult)
                                If Not TypeOf curEle Is Floor OrElse isCross Then
                                    Dim hostVol As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                                    curResult.formula = "体积:" & CTDbl(hostVol)
                                    curResult.result = hostVol
                                    GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                                    AddResult(resultsIs, resultsQd, curResult, CurType)
                                    Continue For
                                End If
                                ' Holes below gzLow × 1,000,000 are dropped from the deduction.
                                ' For example, gzLow 0.5 keeps a 400,000 hole in the volume.
                                If board1ZdVolQD < gzLow * 1000 * 1000 Then
                                    board1ZdVolQD = 0
                                End If
                                If Math.Abs(boardXS - 1) < 0.00001 Then
                                    curResult.formula = "水平面积:" & areaStr & "-洞" & CTDbl(board1ZdVolQD / 1000 / 1000) & "-柱" & CTDbl(poleAreaQD / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & ")×板厚" & CTDbl(Ply / 1000) & "-墙" & CTDbl(tWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(girderVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(jsjVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(dgVol / 1000 / 1000 / 1000) & "-重叠体积" & CTDbl(boardOverVol / 1000 / 1000 / 1000)
                                Else
                                    curResult.formula = "斜板面积:" & areaStr & "-洞" & CTDbl(board1ZdVolQD / 1000 / 1000) & "-柱" & CTDbl(poleAreaQD / 1000 / 1000) & "-后浇带" & CTDbl(hjdArea / 1000 / 1000) & ")×板厚" & CTDbl(Ply / 1000) & "-墙" & CTDbl(tWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(girderVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(jsjVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(dgVol / 1000 / 1000 / 1000) & "-重叠体积" & CTDbl(boardOverVol / 1000 / 1000 / 1000) & "×坡度系数" & CTDbl(boardXS)
                                End If
                                curResult.result = ((perimeter - board1ZdVolQD - poleAreaQD - hjdArea) * Ply - tWallVol - girderVol - jsjVol - dgVol - boardOverVol) * boardXS / 1000 / 1000 / 1000
                            Else
                                Dim volInfo As BoardClass.BoardVolInfo = GetBoardSubVol(boardSolid, interElem, mResult, CurType)
                                If isStandard Then
                                    If Math.Abs(boardXS - 1) < 0.00001 Then
                                        curResult.formula = "板面积:" & areaStr & "×板厚" & CTDbl(Ply / 1000)
                                    Else
                                        curResult.formula = "板面积:" & areaStr & "×板厚" & CTDbl(Ply / 1000) & "×坡度" & CTDbl(boardXS)
                                    End If
                                    curResult.result = perimeter * Ply * boardXS / 1000 / 1000 / 1000
                                Else
                                    curResult.formula = "体积:" & CTDbl(boardVolume)
                                    curResult.result = boardVolume
                                End If
                                curResult.formula &= "-线条" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) & "-砖模" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) & "-柱模" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) & "-墙模" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) & "-梁" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) & "-板" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) & "-集水井" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) & "-电梯井" & CTDbl(volInfo.interDGVol / 1000 / 1000 / 1000)
                                curResult.result -= (volInfo.interXGVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.interTWallVol + volInfo.interGirderVol + volInfo.interBoardVol + volInfo.interJSJVol + volInfo.interDGVol) / 1000 / 1000 / 1000
                            End If
                        End If
                        '检查扣减和附加的情况
                        GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)
                        AddResult(resultsIs, resultsQd, curResult, CurType)
                        Continue For
                    Case "模板-模板米宽槽（㎡）"
                        ' Without isQDDERule this type takes the plain route, whereas
                        ' '模板-钢筋合计图扣梁内面积（㎡）' files nothing in that situation.
                        If PubModule.isQDDERule Then
                            '定额规则
                            Dim conditionResult1 As ArrayList = Nothing, conditionResult2 As ArrayList = Nothing

                            ' Among the methods this gate compares only the concrete mode, because
                            ' CalcBoardGDMBZC receives only methodValue.
                            If GetUserDefineRule(CurProClass, CurType, conditionResult1, conditionResult2) = True AndAlso zcHeight = zcHeightQD AndAlso high1 = high2 AndAlso gzLow = gzHigh AndAlso methodValue.mode = methodValueQD.mode AndAlso waistSupportZHigh = waistSupportZLow AndAlso wallUnderPileLow = wallUnderPileHigh Then
                                ' The shared call passes the QD-side waistSupportZLow and
                                ' wallUnderPileHigh. The gate makes them equal to
                                ' waistSupportZHigh and wallUnderPileLow, so the numbers match
                                ' those of the separate path's Is call.
                                CalcBoardGDMBZC(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, waistSupportZLow, wallUnderPileHigh, methodValue, curResult, CurType)

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(curResult, CurType)
                                Continue For
                            Else
                                CalcBoardGDMBZC(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeight, conditionResult1, colGirderEndCross, jsjParam, jsjHoles, dgParam, high1, gzLow, waistSupportZHigh, wallUnderPileLow, methodValue, curResult, CurType)
                                CalcBoardGDMBZC(boardSolid, otherSolid, perimeter, areaStr, length, isStandard, boardXS, isCross, bottomArea, bottomFaces, sideArea, sideFaces, holeSideArea, holeSideFaces, slabEdgeSolid, slabEdgeArea1, slabEdgeFaces1, slabEdgeArea2, slabEdgeFaces2, zcHeightQD, conditionResult2, colGirderEndCross, jsjParam, jsjHoles, dgParam, high2, gzHigh, waistSupportZLow, wallUnderPileHigh, methodValueQD, qdResult, CurType)

                                resultsIs.Add(curResult, CurType)
                                resultsQd.Add(qdResult, CurType)
                            End If
                        Else
                            '检查扣减和附加的情况
                            GetDedectionsCheckContent(curEle, mResult, MemoryProperDataClass.CurType, CurType, curResult)

                            AddResult(resultsIs, resultsQd, curResult, CurType)
                        End If
                        Continue For
                    Case Else
                        ' Types with no matching case get an empty formula and a result of 0, but
                        ' nothing is filed in either collection.
                        curResult.formula = ""
                        curResult.result = 0
                End Select
            End If
        Next

        ' Post-processing runs only under isQDDERule. Each collection is first resolved in its own
        ' mode, ZDYDE for resultsIs and ZDYQD for resultsQd. GetQDResult then works on both, and
        ' GetEnterpriseResult runs last, on resultsQd. Without isQDDERule nothing further happens
        ' to them in this method.
        If PubModule.isQDDERule = True Then
            GetItemResult(resultsIs, BaseGraphy.Mode.ZDYDE)
            GetItemResult(resultsQd, BaseGraphy.Mode.ZDYQD)
            GetQDResult(resultsIs, resultsQd)
            GetEnterpriseResult(resultsQd)
        End If
    End Sub

End Class
