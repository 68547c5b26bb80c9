' Computes the quantity results for the element in curEle across the count cards that apply to its
' class, then hands them to the rule-based result builders. Shared inputs are gathered once before
' the loop: a size label from the element outline, hole, WM and pole deduction areas at a lower
' and an upper area threshold, the support elevation, the GetBoardXS factor, a characteristic
' string, and whether any girder's GetGirderXS factor exceeds 1. The loop then sends each applied
' card to its calc helper. Girder parameter lists are built and sorted lazily, the first time a
' card needs them. Every card writes into two collections keyed by card name, areaPlyResult and
' deAreaPlyResult, which reach GetItemResult, GetQDResult and GetEnterpriseResult only when
' isQDDERule is on.
Imports Autodesk.Revit.DB
Imports System.Math
Imports CptLib
Imports RevitLib
Imports CadLib
Imports RevitGeometryLib
Imports Autodesk.Revit.ApplicationServices
Imports ComponentLib
Imports RevitCXConversionLib
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits CPTCalc.BaoWenDecorateBase
    ''' <summary>
    ''' 卫生间找坡层
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcTP1()
        ' GAODI is read as text and counts as a number only when IsNumeric accepts it; a missing
        ' or non-numeric value gives 0. gaodi is used only in the LIANJIEZHU card, where a value
        ' of 0 or less leaves that card's result unscaled.
        Dim liftHeight As String = RevitDBOClass.GetPropertyValue(curEle, PropertyName.GAODI, m_doc)
        Dim gaodi As Double = IIf(IsNumeric(liftHeight), liftHeight, 0)
        ' isWashRoom is True only when the TOILET property exists and equals PropertyName.SHI; a
        ' Nothing value leaves it False. Inside the loop it makes the MTJSJ and DECKMOD cards
        ' skip, and the WSJMTJSJ and YUANXING cards run only when it is True.
        Dim WashingRoom As String = RevitDBOClass.GetPropertyValue(curEle, PropertyName.TOILET, m_doc)
        Dim isWashRoom As Boolean = False
        If Not WashingRoom Is Nothing Then
            If WashingRoom = PropertyName.SHI Then
                isWashRoom = True
            End If
        End If
        Dim areaTotal As Double = 0.0#
        Dim label1 As String = ""
        Dim areaLength As Double = 0.0#
        Dim areaWidth As Double = 0.0#
        ' When CalcArea returns True the label is length and width, each divided by 1000 and
        ' joined by "*", so 3600 by 2400 shows as 3.6 and 2.4. Otherwise it falls back to the
        ' total divided by 1000 twice, so 8640000 shows as 8.64. areaTotal itself stays unscaled
        ' and goes as is to CalcTpArea1.
        If CalcArea(CurGraphy, areaLength, areaWidth, areaTotal) Then
            label1 = CTDbl(areaLength / 1000.0#) & "*" & CTDbl(areaWidth / 1000.0#)
        Else
            label1 = CTDbl(areaTotal / 1000.0# / 1000.0#)    '精确到0.000
        End If
        ' board holds the colFloor elements that GetTPRelationBoard relates to curEle. It is
        ' passed to both hole-area steps below and is separate from boardObj, which comes from
        ' GetRelationBoard.
        Dim board As List(Of Element) = GetTPRelationBoard(colFloor, curEle)
        Dim Special As Collection = Nothing
        Dim holeWM As Collection = Nothing
        ' Special starts as Nothing, goes to GetHoleObj, and is then forwarded to every
        ' GetLDMHoleAreaByEntity and GetWmHoleArea call, so those calls see whatever GetHoleObj
        ' leaves in it.
        holeWM = GetHoleObj(m_doc, m_app, curEle, Special)
        Dim WMMinArea As Double = 0.0#
        Dim wmMaxArea As Double = 0.0#
        Dim wmcondition As String = PropertyName.WRLJMJ
        ''面积大于 获取两个值
        GetConditionValue(wmcondition, WMMinArea, wmMaxArea)
        Dim jsjAreaArray As New Collection, xsjAreaArray As New Collection
        ' Two new, empty collections go to CalcJSJArea together with colLDMJSJ and the fixed value
        ' 300000.0. jsjAreaArray is then given to both hole-area calls, while xsjAreaArray is not
        ' read again in this method.
        CalcJSJArea(colLDMJSJ, 300000.0#, jsjAreaArray, xsjAreaArray)
        Dim holeArea1 As Double = 0.0# ''vk<[动态标注]另一个面积>
        Dim holeArea2 As Double = 0.0# ''vk<[动态标注]另一个面积>
        Dim holeLabel1 As String = "" ''vk<[动态标注]另一个标注>
        Dim holeLabel2 As String = "" ''vk<[动态标注]另一个标注>
        Dim hole1List As Collection = Nothing ''vk<[动态标注]另一个标注对象>
        Dim hole2List As Collection = Nothing ''vk<[动态标注]另一个标注对象>
        ' With matching thresholds, the second hole area, label and list are plain copies of the
        ' first, and hole2List refers to the same Collection as hole1List. With different
        ' thresholds, GetLDMHoleAreaByEntity runs once per threshold. Later steps consume these
        ' values in pairs: suffix 1 with the lower threshold and suffix 2 with the upper.
        If Abs(WMMinArea - wmMaxArea) < PRECISION Then
            holeArea1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, Special, board, CDbl(WMMinArea * 1000.0# * 1000.0#), jsjAreaArray, holeLabel1, hole1List)
            holeArea2 = holeArea1
            holeLabel2 = holeLabel1
            hole2List = hole1List
        Else
            holeArea1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, Special, board, CDbl(WMMinArea * 1000.0# * 1000.0#), jsjAreaArray, holeLabel1, hole1List)
            holeArea2 = GetLDMHoleAreaByEntity(curEle, CurGraphy, Special, board, CDbl(wmMaxArea * 1000.0# * 1000.0#), jsjAreaArray, holeLabel2, hole2List)
        End If

        Dim holeWMArea1 As Double = 0.0#   ''vk<[动态标注]面积>
        ' Unlike the block above, these two calls always run, even when the thresholds match. Each
        ' one receives the hole label produced above for the same threshold, so this step must
        ' stay after the hole-area step.
        holeWMArea1 = GetWmHoleArea(CurGraphy, holeWM, Special, WMMinArea * 1000.0# * 1000.0#, board, holeLabel1)
        Dim holeWMArea2 As Double = 0.0#   ''vk<[动态标注]面积>
        holeWMArea2 = GetWmHoleArea(CurGraphy, holeWM, Special, wmMaxArea * 1000.0# * 1000.0#, board, holeLabel2)

        ' Only the first related board is used. An empty or Nothing list leaves boardObj as
        ' Nothing, and many girder and AddLends steps below then skip their board-dependent work.
        Dim boardList As List(Of Element) = GetRelationBoard(colFloor, m_doc, curEle, CurGraphy)
        Dim boardObj As Element = Nothing
        If Not boardList Is Nothing AndAlso boardList.Count > 0 Then
            boardObj = boardList(0)
        End If

        ''获取支撑点处标高
        Dim tpElevation As Double = 0.0#
        ' The support-point elevation is read once and passed unchanged to the CalcTpArea1 to
        ' CalcTpArea5, CalcMtjsj, CalcMtjsjYX and CalcMtjsjAddFloor calls.
        tpElevation = Elevation.GetTPSupportingPointElevation(m_doc, curEle)
        Dim boardType As Double = 1
        Dim boardXSFlag As Boolean = False
        ' boardType is the GetBoardXS factor of curEle itself. A value of exactly 1.0 is what lets
        ' the LIANJIE, JIECHU and LIANJIEQIANG1 cards build their girder lists. It is also passed
        ' into the area calcs.
        boardType = BoardClass.GetBoardXS(m_doc, m_app, curEle, boardXSFlag)

        Dim boardFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curEle)
        ' isslopeTp is class state, not a local. It is False only when the factor is 1 within
        ' 0.0001 and the bottom face of curEle is a PlanarFace. A non-planar bottom, or a factor
        ' such as 1.05, sets it True. It is set before the card loop, so the helpers called from
        ' the loop see the value for this element.
        If Abs(boardType - 1.0#) < 0.0001 AndAlso TypeOf boardFace Is PlanarFace Then
            isslopeTp = False
        Else
            isslopeTp = True
        End If
        ' boardTypeMTJ is derived from boardObj, which may be Nothing at this point. It is read
        ' only by the CalcMtjsj, CalcMtjsjYX and CalcMtjsjAddFloor calls.
        Dim boardTypeMTJ As Double = GetTPMTJSJRelativHeight(boardObj)
        ' These two flags keep the girder lists lazy. girderVisB guards girderColl1 to girderColl8
        ' and girderVisB1 guards girderColl9 to girderColl14, so each group is built and sorted at
        ' most once per call however many cards ask for it.
        Dim girderVisB As Boolean = False  ''vk<用于判断是否已求出梁>
        Dim girderVisB1 As Boolean = False  ''vk<用于判断是否已求出梁>
        Dim lbArea1 As String = ""    ''vk<[动态标注]梁的洞口标注>
        Dim lbArea2 As String = ""    ''vk<[动态标注]梁的洞口标注1>
        Dim wmArea1 As Double = 0.0#  ''vk<[动态标注]梁的洞口标注面积>
        Dim wmArea2 As Double = 0.0#  ''vk<[动态标注]梁的洞口标注面积1>
        Dim BeamGridList1 As New Collection '填充设置洞口1（标注）
        Dim BeamGridList2 As New Collection '填充设置洞口2（标注）
        ' The pole deduction areas follow the same one-or-two threshold rule as the hole areas and
        ' take hole1List or hole2List from that step, so the two steps must keep this order. With
        ' matching thresholds, BeamGridList2 becomes the very same Collection object as
        ' BeamGridList1, not a copy.
        If Abs(WMMinArea - wmMaxArea) < PRECISION Then
            wmArea1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, CDbl(WMMinArea * 1000.0# * 1000.0#), colPole, colWallLB, hole1List, lbArea1, Nothing, BeamGridList1)
            wmArea2 = wmArea1
            lbArea2 = lbArea1
            BeamGridList2 = BeamGridList1
        Else
            wmArea1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, CDbl(WMMinArea * 1000.0# * 1000.0#), colPole, colWallLB, hole1List, lbArea1, Nothing, BeamGridList1)
            wmArea2 = GetLDMPoleAreaByEntity(curEle, CurGraphy, CDbl(wmMaxArea * 1000.0# * 1000.0#), colPole, colWallLB, hole2List, lbArea2, Nothing, BeamGridList2)
        End If
        ' Fourteen girder parameter lists start empty. CalcGriderParam receives the first eight
        ' and CalcGriderParam1 the last six. A card whose guard conditions fail still passes these
        ' lists to its calc, just empty.
        Dim girderColl1 As New List(Of griderParam1)
        Dim girderColl2 As New List(Of griderParam1)
        Dim girderColl3 As New List(Of griderParam1)
        Dim girderColl4 As New List(Of griderParam1)
        Dim girderColl5 As New List(Of griderParam1)
        Dim girderColl6 As New List(Of griderParam1)
        Dim girderColl7 As New List(Of griderParam1)
        Dim girderColl8 As New List(Of griderParam1)
        Dim girderColl9 As New List(Of griderParam1)
        Dim girderColl10 As New List(Of griderParam1)
        Dim girderColl11 As New List(Of griderParam1)
        Dim girderColl12 As New List(Of griderParam1)
        Dim girderColl13 As New List(Of griderParam1)
        Dim girderColl14 As New List(Of griderParam1)
        ' listCount holds the card names configured for the current class. Only names also found
        ' in AppendList are processed, in listCount order.
        Dim listCount As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Where a card computes two results, the lower-threshold result built with formulaJS1 goes
        ' to areaPlyResult and the upper-threshold result built with formulaJS goes to
        ' deAreaPlyResult. At the end they are processed in ZDYDE and ZDYQD mode respectively.
        ' Collection.Add throws on a duplicate key, so each card name may be added only once per
        ' collection.
        Dim areaPlyResult As New Collection  ''vk<二次扣减面积>
        Dim deAreaPlyResult As New Collection  ''vk<递减面积>
        ' Both method values come from TPCHICUNFA, one through the plain lookup and one through
        ' the QD lookup. Only the DECKMOD card reads them, and it shares a single result only when
        ' their mode fields agree.
        Dim methodname As CptLib.CalcMethod = GetMethodValue(PropertyName.TPCHICUNFA)
        Dim methodname1 As CptLib.CalcMethod = GetMethodQDValue(PropertyName.TPCHICUNFA)
        Dim classname As String = MemoryProperDataClass.CurType
        Dim collisionName As String = ""
        ' collisionName is built up before the loop from the element, its type's TPCAIZHILEIBIE
        ' value, the NIPOcHUANDU value and AddAnnotation. It is then set as the characteristic of
        ' every CalcResult the loop creates, so all these calls must stay ahead of the loop.
        AddCharacteristic(curEle, collisionName)
        AddCharacteristic(PropertyName.TPCAIZHILEIBIE, RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), PropertyName.TPCAIZHILEIBIE, m_doc), collisionName)
        ' The NIPOCHUNDU value counts only when it is present and numeric, otherwise 0. It is
        ' divided by 1000 when added as a characteristic, so 30 becomes 0.03.
        Dim nipochundu As String = RevitDBOClass.GetPropertyValue(curEle, PropertyName.NIPOCHUNDU, m_doc) '泥坡厚度
        Dim nipochunduValue As Double = 0
        If Not nipochundu Is Nothing AndAlso IsNumeric(nipochundu) Then
            nipochunduValue = CTDbl(nipochundu)
        End If
        Dim girderVisible As Boolean = True
        ' girderVisible turns False once any girder in colGirder has a GetGirderXS factor more
        ' than 0.0001 above 1, for example 1.2. Factors of 1 or below, or 1.00005, keep it True.
        ' The loop does not stop early, so every girder is still evaluated.
        For Each ele As Element In colGirder
            If GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele), ele) - 1.0# > 0.0001 Then
                girderVisible = False
            End If
        Next
        ' AppendList filters the card names: a name in listCount that AppendList does not contain
        ' produces no entry in either result collection.
        Dim AppendList As Collection = GetAppliedCountItem()
        AddCharacteristic(PropertyName.NIPOcHUANDU, CTDbl(nipochunduValue / 1000.0#), collisionName) '泥坡厚度
        AddAnnotation(curEle, collisionName)
        For Each CardName As String In listCount
            If AppendList.Contains(CardName) Then
                Dim cgridList As New Collection
                ' Each applied card gets two fresh results, both stamped with collisionName, the
                ' card's remark and a pfid from GetIntWallpfid. Cards that yield one value store
                ' resultArea alone, and cards that yield two use resultArea1 for the second.
                Dim resultArea As New CalcResult With {.characteristic = collisionName,
                                                    .remark = GetRemark(curEle, curValue.cptClass, CardName)}
                resultArea.pfid = GetIntWallpfid()
                Dim resultArea1 As New CalcResult With {.characteristic = collisionName,
                                                   .remark = GetRemark(curEle, curValue.cptClass, CardName)}
                resultArea1.pfid = GetIntWallpfid()
                Select Case CardName
                    ' The LIANJIELIANG, LIANJIEQIANG and LIANJIEZHU cards build girder lists only
                    ' when the element factor is exactly 1.0 and girderVisible holds. The first
                    ' group is built even when boardObj is Nothing, while the second group also
                    ' needs a board. Each list is sorted by OrderGirderParam right after its group
                    ' is built.
                    Case PropertyName.LIANJIELIANG ''vk<"连接梁">
                        If boardType = 1.0# AndAlso girderVisible Then
                            If girderVisB = False Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                            If (girderVisB1 = False) AndAlso (Not boardObj Is Nothing) Then
                                CalcGriderParam1(colWall, colAllGirder, colPole, boardObj, girderColl9, girderColl10, girderColl11, girderColl12, girderColl13, girderColl14)
                                girderVisB1 = True
                                OrderGirderParam(girderColl9)
                                OrderGirderParam(girderColl10)
                                OrderGirderParam(girderColl11)
                                OrderGirderParam(girderColl12)
                                OrderGirderParam(girderColl13)
                                OrderGirderParam(girderColl14)
                            End If
                        End If
                        ' With isQDDERule on, the card is computed from the user-defined rule.
                        ' With it off, GetDedectionsCheckContent fills resultArea, and that one
                        ' object is stored in both collections.
                        If PubModule.isQDDERule Then
                            Dim Datainter As Double = 1
                            ' Datainter is the GetWMXs factor of curEle rounded to three places,
                            ' so 1.23456 is passed as 1.235.
                            Datainter = GetWMXs(curEle)
                            Datainter = Math.Round(Datainter, 3)
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            ' GetUserDefineRule is the left operand, so it always runs and
                            ' supplies formulaJS1 and formulaJS to whichever branch follows. A
                            ' single result is used only when the rule is found and both
                            ' thresholds match. Otherwise the card is computed twice, even when
                            ' the rule was not found.
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then ''vk<获取当前图元当前构件相关的清单规则>
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                ' The same resultArea object is stored under this card in both
                                ' collections, so a change made to it through one collection shows
                                ' in the other.
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                ' The first call uses the lower-threshold hole, WM and pole inputs
                                ' with formulaJS1. The second uses the upper-threshold inputs with
                                ' formulaJS and writes into resultArea1. The girder lists, label1
                                ' and areaTotal are the same for both.
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea2, holeLabel2, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' LIANJIEQIANG does not store its results directly. Both results go through
                    ' GetXsPly, and the collections it fills are stored as nested entries. When
                    ' isQDDERule is off, these are the two fresh results, left uncomputed.
                    Case PropertyName.LIANJIEQIANG ''vk<"连接墙">
                        If boardType = 1.0# AndAlso girderVisible Then
                            If girderVisB = False Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                            If (girderVisB1 = False) AndAlso (Not boardObj Is Nothing) Then
                                CalcGriderParam1(colWall, colAllGirder, colPole, boardObj, girderColl9, girderColl10, girderColl11, girderColl12, girderColl13, girderColl14)
                                girderVisB1 = True
                                OrderGirderParam(girderColl9)
                                OrderGirderParam(girderColl10)
                                OrderGirderParam(girderColl11)
                                OrderGirderParam(girderColl12)
                                OrderGirderParam(girderColl13)
                                OrderGirderParam(girderColl14)
                            End If
                        End If
                        Dim xsDeAreaResult As New Collection
                        Dim xsAreaResult As New Collection
                        If PubModule.isQDDERule Then
                            Dim Datainter As Double = 1
                            Datainter = GetWMXs(curEle)
                            Datainter = Math.Round(Datainter, 3)
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                ' resultArea1 becomes a Copy rather than the same object, so
                                ' GetXsPly receives two separate results even though only one was
                                ' computed.
                                resultArea1 = resultArea.Copy
                            Else
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                         holeWMArea2, holeLabel2, girderColl1, girderColl2, girderColl5,
                                         girderColl6, girderColl7, girderColl8, boardType,
                                         formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)    ''vk<添加扣减面积>
                            End If
                        End If
                        ' Because of this, code reading areaPlyResult and deAreaPlyResult must
                        ' handle both CalcResult entries and nested Collection entries. The
                        ' WSJMTJSJ, YUANXING and DINGMIAN cards store nested collections too.
                        GetXsPly(CardName, resultArea, resultArea1, xsDeAreaResult, xsAreaResult, collisionName) '获取墙的多个清单计算结果
                        areaPlyResult.Add(xsAreaResult, CardName)
                        deAreaPlyResult.Add(xsDeAreaResult, CardName)
                    ' LIANJIEZHU has no branch for isQDDERule off, so in that mode it adds nothing
                    ' to either collection.
                    Case PropertyName.LIANJIEZHU ''vk<"连接柱">
                        If boardType = 1.0# AndAlso girderVisible Then
                            If girderVisB = False Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                            If (girderVisB1 = False) AndAlso (Not boardObj Is Nothing) Then
                                CalcGriderParam1(colWall, colAllGirder, colPole, boardObj, girderColl9, girderColl10, girderColl11, girderColl12, girderColl13, girderColl14)
                                girderVisB1 = True
                                OrderGirderParam(girderColl9)
                                OrderGirderParam(girderColl10)
                                OrderGirderParam(girderColl11)
                                OrderGirderParam(girderColl12)
                                OrderGirderParam(girderColl13)
                                OrderGirderParam(girderColl14)
                            End If
                        End If
                        If PubModule.isQDDERule Then ''vk<面积>
                            Dim Datainter As Double = 1
                            Datainter = GetWMXs(curEle)
                            Datainter = Math.Round(Datainter, 3)
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                          holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                          girderColl6, girderColl7, girderColl8, boardType,
                                          formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)   ''vk<添加扣减面积>
                                ' A non-empty result is scaled by gaodi divided by 1000: a result
                                ' of 2.5 with gaodi 120 becomes 0.3, and the formula text gains
                                ' the factor 0.12. A zero or negative gaodi, or an empty formula,
                                ' leaves the result as computed.
                                If Not resultArea.formula Is Nothing AndAlso resultArea.formula.Length > 0 AndAlso gaodi > 0 Then
                                    resultArea.formula = "(" & resultArea.formula & "*" & CTDbl(gaodi / 1000.0#)
                                    resultArea.result = resultArea.result * gaodi / 1000.0#
                                End If
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                           holeWMArea1, holeLabel1, girderColl1, girderColl2, girderColl5,
                                           girderColl6, girderColl7, girderColl8, boardType,
                                           formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)   ''vk<添加扣减面积>
                                If Not resultArea.formula Is Nothing AndAlso resultArea.formula.Length > 0 AndAlso gaodi > 0 Then
                                    resultArea.formula = "(" & resultArea.formula & "*" & CTDbl(gaodi / 1000.0#)
                                    resultArea.result = resultArea.result * gaodi / 1000.0#
                                End If
                                CalcTpArea1(tpElevation, boardObj, areaTotal, label1, Datainter,
                                           holeWMArea2, holeLabel2, girderColl1, girderColl2, girderColl5,
                                           girderColl6, girderColl7, girderColl8, boardType,
                                           formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)   ''vk<添加扣减面积>
                                If Not resultArea1.formula Is Nothing AndAlso resultArea1.formula.Length > 0 AndAlso gaodi > 0 Then
                                    resultArea1.formula = "(" & resultArea1.formula & "*" & CTDbl(gaodi / 1000.0#)
                                    resultArea1.result = resultArea1.result * gaodi / 1000.0#
                                End If
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        End If
                    ' JIECHULIANG builds only the first girder group, and CalcTpArea2 reads
                    ' girderColl3 and girderColl4 from it. If the factor is not 1.0, or
                    ' girderVisible is False, those lists stay empty unless an earlier card built
                    ' them.
                    Case PropertyName.JIECHULIANG  '''接触梁
                        If boardType = 1.0# AndAlso girderVisible Then
                            If girderVisB = False Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea2(tpElevation, boardObj, girderColl3, girderColl4, boardType,
                                     formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpArea2(tpElevation, boardObj, girderColl3, girderColl4, boardType,
                                    formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                CalcTpArea2(tpElevation, boardObj, girderColl3, girderColl4, boardType,
                                    formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' GetDDArea is called as a statement, only when the IsUserDefineRule mode is
                    ' off and a board exists; nothing here reads a value back from it.
                    Case PropertyName.DINGDINGMIAN ''vk<"顶顶面数量">
                        If Not PubModule.IsUserDefineRule AndAlso boardObj IsNot Nothing Then
                            GetDDArea(CurGraphy, boardObj)
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then ''vk<获取当前图元当前构件相关的清单规则>
                                ' CalcTpDdArea takes the WM hole area, the hole label and the pole
                                ' label computed earlier, but no elevation or girder lists.
                                CalcTpDdArea(boardType, formulaJS1, holeArea1, holeWMArea1,
                                             holeLabel1, wmArea1, lbArea1, BeamGridList1, resultArea, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpDdArea(boardType, formulaJS1, holeArea1, holeWMArea1,
                                         holeLabel1, wmArea1, lbArea1, BeamGridList1, resultArea, CardName)
                                CalcTpDdArea(boardType, formulaJS, holeArea2, holeWMArea2,
                                         holeLabel2, wmArea2, lbArea2, BeamGridList2, resultArea1, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' A washroom element skips MTJSJ and is handled by the WSJMTJSJ and YUANXING
                    ' cards instead.
                    Case PropertyName.MTJSJ ''vk<"门窗套三件"
                        If isWashRoom Then Continue For ''vk<如果是卫生间找坡层，不计算门下洞口>
                        Dim AddLends As Double = 0.0#
                        Dim AddRangeRigth As Double = 0.0#
                        ' AddLends and AddRangeRigth start at 0 and stay 0 without a board. With a
                        ' board, GetBoardAbsoluteUDHeight supplies both. When the board's factor
                        ' boardXS1 differs from 1, AddLends is replaced by their mean minus half
                        ' of boardXS divided by the factor. For example, 100 and 200 with boardXS
                        ' 120 and factor 1.2 give 150 - 50 = 100.
                        If Not boardObj Is Nothing Then
                            Dim boardXS As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, boardObj)  ''板的厚度标注
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardObj, AddRangeRigth, AddLends)
                            ' boardXSFlag was last passed for curEle, so it is reset to False
                            ' before being passed for this board.
                            boardXSFlag = False
                            Dim boardXS1 As Double = BoardClass.GetBoardXS(m_doc, m_app, boardObj, boardXSFlag)
                            If Not (Abs(boardXS1 - 1.0#) < 0.00001) Then
                                AddLends = (AddLends + AddRangeRigth) / 2.0# - boardXS / boardXS1 / 2.0#
                            End If
                        End If

                        Dim mdmtjcondition As Double = 0.0
                        Dim mdmtjcondition1 As Double = 0.0
                        Dim mdmtjcondition2 As String = PropertyName.FS_LJBM
                        ' FS_LJBM gives two condition values, each multiplied by 1000, so 0.3
                        ' becomes 300. The lower value goes with the first CalcMtjsj call and the
                        ' upper value with the second.
                        GetConditionValue(mdmtjcondition2, mdmtjcondition, mdmtjcondition1)
                        mdmtjcondition *= 1000.0#
                        mdmtjcondition1 *= 1000.0#

                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            ' A single shared result here needs all three conditions: the rule is
                            ' found, the two FS_LJBM values match, and the area thresholds match.
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(mdmtjcondition - mdmtjcondition1) < PRECISION AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then ''vk<获取当前图元当前构件相关的清单规则>
                                CalcMtjsj(AddLends,
                                    tpElevation, boardTypeMTJ, boardType,
                                    formulaJS1, holeArea1, wmArea1,
                                    lbArea1, BeamGridList1, mdmtjcondition,
                                    resultArea, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcMtjsj(AddLends,
                                  tpElevation, boardTypeMTJ, boardType,
                                  formulaJS1, holeArea1, wmArea1,
                                  lbArea1, BeamGridList1, mdmtjcondition,
                                  resultArea, CardName)
                                CalcMtjsj(AddLends,
                                    tpElevation, boardTypeMTJ, boardType,
                                    formulaJS, holeArea2, wmArea2,
                                    lbArea2, BeamGridList2, mdmtjcondition1,
                                    resultArea1, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' A washroom element skips DECKMOD. When PubModule.MTJCondition is 0, the card
                    ' takes the GetDedectionsCheckContent result and Continue For skips the rest
                    ' of the case. With MTJCondition non-zero and isQDDERule off, it adds nothing.
                    Case PropertyName.DECKMOD
                        If isWashRoom Then Continue For ''vk<如果是卫生间找坡层，不计算地轴>
                        If PubModule.MTJCondition = 0# Then
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                            Continue For
                        End If
                        Dim AddLends As Double = 0.0#
                        Dim AddRangeRigth As Double = 0.0#
                        If Not boardObj Is Nothing Then
                            Dim boardXS As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, boardObj)  ''板的厚度标注
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardObj, AddRangeRigth, AddLends)
                            boardXSFlag = False
                            Dim boardXS1 As Double = BoardClass.GetBoardXS(m_doc, m_app, boardObj, boardXSFlag)
                            If Not (Abs(boardXS1 - 1.0#) < 0.00001) Then
                                AddLends = (AddLends + AddRangeRigth) / 2.0# - boardXS / boardXS1 / 2.0#
                            End If
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            ' The shared result also requires methodname and methodname1 to have
                            ' the same mode. Otherwise each CalcMtjsjAddFloor call gets its own
                            ' method value.
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION AndAlso methodname.mode = methodname1.mode Then ''vk<获取当前图元当前构件相关的清单规则>
                                CalcMtjsjAddFloor(AddLends,
                                             tpElevation, boardTypeMTJ, boardType,
                                             formulaJS1, holeArea1, wmArea1,
                                             lbArea1, BeamGridList1, methodname, resultArea, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcMtjsjAddFloor(AddLends,
                                            tpElevation, boardTypeMTJ, boardType,
                                            formulaJS1, holeArea1, wmArea1,
                                            lbArea1, BeamGridList1, methodname, resultArea, CardName)
                                CalcMtjsjAddFloor(AddLends,
                                            tpElevation, boardTypeMTJ, boardType,
                                            formulaJS, holeArea2, wmArea2,
                                            lbArea2, BeamGridList2, methodname1, resultArea1, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        End If
                    ' WSJMTJSJ runs only for a washroom element. Each extra value from FJHXZDZ
                    ' yields its own CalcMtjsj result, so the card stores nested collections keyed
                    ' by the paired names rather than one result.
                    Case PropertyName.WSJMTJSJ
                        If Not isWashRoom Then Continue For
                        Dim AddLends As Double = 0.0#
                        Dim AddRangeRigth As Double = 0.0#
                        If Not boardObj Is Nothing Then
                            Dim boardXS As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, boardObj)  ''板的厚度标注
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardObj, AddRangeRigth, AddLends)
                            boardXSFlag = False
                            Dim boardXS1 As Double = BoardClass.GetBoardXS(m_doc, m_app, boardObj, boardXSFlag)
                            If Not (Abs(boardXS1 - 1.0#) < 0.00001) Then
                                AddLends = (AddLends + AddRangeRigth) / 2.0# - boardXS / boardXS1 / 2.0#
                            End If
                        End If
                        Dim deAreaAddResult As New Collection
                        Dim areaAddResult As New Collection
                        Dim areaAddValues As Collection = Nothing
                        Dim deAreaAddValues As Collection = Nothing
                        ' areaAddValues and deAreaAddValues are flat value/key lists: item i is
                        ' the value and item i + 1 is the key it is stored under, which is why the
                        ' loops start at 1 and step by 2. An odd item count would make the last i
                        ' + 1 lookup fail.
                        GetItemAddValue(MemoryProperDataClass.CurType, CardName, PropertyName.FJHXZDZ, areaAddValues, deAreaAddValues)
                        Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                        If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                            ' calcedList caches results by the value's text, so a repeated value
                            ' is computed once. In this branch both lists use formulaJS1, so one
                            ' cache serves both. For example, values 0.5, 0.5 and 0.8 give two
                            ' CalcMtjsj calls and three stored entries.
                            Dim calcedList As New Collection
                            If areaAddValues.Count > 0 Then
                                For i As Integer = 1 To areaAddValues.Count Step 2
                                    If calcedList.Contains(CStr(areaAddValues(i))) Then
                                        resultArea1 = CType(calcedList(areaAddValues(i)), CalcResult)
                                        ' Entries are stored as Copies, so a later CalcMtjsj call
                                        ' that reuses resultArea1 as its output object leaves
                                        ' entries already in areaAddResult unchanged.
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                    Else
                                        ' The value is multiplied by 1000 before use, so 0.5 is
                                        ' passed as 500.
                                        Dim addValue As Double = CDbl(areaAddValues(i) * 1000)
                                        CalcMtjsj(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, addValue, resultArea1, CardName)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                        calcedList.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                    End If
                                Next
                            End If
                            If deAreaAddValues.Count > 0 Then
                                For i As Integer = 1 To deAreaAddValues.Count Step 2
                                    If calcedList.Contains(CStr(deAreaAddValues(i))) Then
                                        resultArea = CType(calcedList(deAreaAddValues(i)), CalcResult)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                    Else
                                        Dim addValue As Double = CDbl(deAreaAddValues(i) * 1000)
                                        CalcMtjsj(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, addValue, resultArea, CardName)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                        calcedList.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                    End If
                                Next
                            End If
                            areaPlyResult.Add(areaAddResult, CardName)
                            deAreaPlyResult.Add(deAreaAddResult, CardName)
                        Else
                            ' In this branch the area list uses formulaJS1 and the other list uses
                            ' formulaJS, so each list keeps its own cache. Sharing one cache would
                            ' hand a result built with one formula list to the other list.
                            Dim calcedList1 As New Collection
                            If areaAddValues.Count > 0 Then
                                For i As Integer = 1 To areaAddValues.Count Step 2
                                    If calcedList1.Contains(CStr(areaAddValues(i))) Then
                                        resultArea1 = CType(calcedList1(areaAddValues(i)), CalcResult)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                    Else
                                        Dim addValue As Double = CDbl(areaAddValues(i) * 1000)
                                        CalcMtjsj(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, addValue, resultArea1, CardName)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                        calcedList1.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                    End If
                                Next
                            End If
                            Dim calcedList2 As New Collection
                            If deAreaAddValues.Count > 0 Then
                                For i As Integer = 1 To deAreaAddValues.Count Step 2
                                    If calcedList2.Contains(CStr(deAreaAddValues(i))) Then
                                        resultArea = CType(calcedList2(deAreaAddValues(i)), CalcResult)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                    Else
                                        Dim addValue As Double = CDbl(deAreaAddValues(i) * 1000)
                                        CalcMtjsj(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS, holeArea1, wmArea1, lbArea1, BeamGridList1, addValue, resultArea, CardName)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                        calcedList2.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                    End If
                                Next
                            End If
                            areaPlyResult.Add(areaAddResult, CardName)
                            deAreaPlyResult.Add(deAreaAddResult, CardName)
                        End If
                    ' YUANXING mirrors WSJMTJSJ, including the washroom-only rule, the FJHXZDZ
                    ' pairs and the caching, but it calls CalcMtjsjYX and passes each value as
                    ' radiusTP.
                    Case PropertyName.YUANXING ''vk<圆形>
                        If Not isWashRoom Then Continue For
                        Dim AddLends As Double = 0.0#
                        Dim AddRangeRigth As Double = 0.0#
                        If Not boardObj Is Nothing Then
                            Dim boardXS As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, boardObj)  ''板的厚度标注
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardObj, AddRangeRigth, AddLends)
                            boardXSFlag = False
                            Dim boardXS1 As Double = BoardClass.GetBoardXS(m_doc, m_app, boardObj, boardXSFlag)
                            If Not (Abs(boardXS1 - 1.0#) < 0.00001) Then
                                AddLends = (AddLends + AddRangeRigth) / 2.0# - boardXS / boardXS1 / 2.0#
                            End If
                        End If
                        Dim deAreaAddResult As New Collection
                        Dim areaAddResult As New Collection
                        Dim areaAddValues As Collection = Nothing
                        Dim deAreaAddValues As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, CardName, PropertyName.FJHXZDZ, areaAddValues, deAreaAddValues)
                        Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                        If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                            Dim calcedList As New Collection
                            If areaAddValues.Count > 0 Then
                                For i As Integer = 1 To areaAddValues.Count Step 2
                                    If calcedList.Contains(CStr(areaAddValues(i))) Then
                                        resultArea1 = CType(calcedList(areaAddValues(i)), CalcResult)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                    Else
                                        ' The value is multiplied by 1000, so 0.6 is passed as a
                                        ' radiusTP of 600.
                                        Dim radiusTP As Double = CDbl(areaAddValues(i) * 1000)
                                        CalcMtjsjYX(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, radiusTP, resultArea1, CardName)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                        calcedList.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                    End If
                                Next
                            End If
                            If deAreaAddValues.Count > 0 Then
                                For i As Integer = 1 To deAreaAddValues.Count Step 2
                                    If calcedList.Contains(CStr(deAreaAddValues(i))) Then
                                        resultArea = CType(calcedList(deAreaAddValues(i)), CalcResult)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                    Else
                                        Dim radiusTP As Double = CDbl(deAreaAddValues(i) * 1000)
                                        CalcMtjsjYX(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, radiusTP, resultArea, CardName)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                        calcedList.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                    End If
                                Next
                            End If
                            areaPlyResult.Add(areaAddResult, CardName)
                            deAreaPlyResult.Add(deAreaAddResult, CardName)
                        Else
                            Dim calcedList1 As New Collection
                            If areaAddValues.Count > 0 Then
                                For i As Integer = 1 To areaAddValues.Count Step 2
                                    If calcedList1.Contains(CStr(areaAddValues(i))) Then
                                        resultArea1 = CType(calcedList1(areaAddValues(i)), CalcResult)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                    Else
                                        Dim radiusTP As Double = CDbl(areaAddValues(i) * 1000)
                                        CalcMtjsjYX(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS1, holeArea1, wmArea1, lbArea1, BeamGridList1, radiusTP, resultArea1, CardName)
                                        areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                        calcedList1.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                    End If
                                Next
                            End If
                            Dim calcedList2 As New Collection
                            If deAreaAddValues.Count > 0 Then
                                For i As Integer = 1 To deAreaAddValues.Count Step 2
                                    If calcedList2.Contains(CStr(deAreaAddValues(i))) Then
                                        resultArea = CType(calcedList2(deAreaAddValues(i)), CalcResult)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                    Else
                                        Dim radiusTP As Double = CDbl(deAreaAddValues(i) * 1000)
                                        CalcMtjsjYX(AddLends, tpElevation, boardTypeMTJ, boardType, formulaJS, holeArea1, wmArea1, lbArea1, BeamGridList1, radiusTP, resultArea, CardName)
                                        deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                        calcedList2.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                    End If
                                Next
                            End If
                            areaPlyResult.Add(areaAddResult, CardName)
                            deAreaPlyResult.Add(deAreaAddResult, CardName)
                        End If
                    ' JIECHUZHU builds only the first girder group, and only when the factor is
                    ' exactly 1.0, girderVisible holds and a board exists. CalcTpArea3 then reads
                    ' girderColl1 and girderColl2.
                    Case PropertyName.JIECHUZHU
                        If boardType = 1.0# Then
                            If girderVisible AndAlso girderVisB = False AndAlso (Not boardObj Is Nothing) Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea3(tpElevation, boardObj, girderColl1, girderColl2, boardType,
                                     formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpArea3(tpElevation, boardObj, girderColl1, girderColl2, boardType,
                                     formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                CalcTpArea3(tpElevation, boardObj, girderColl1, girderColl2, boardType,
                                     formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' LIANJIEQIANG1 builds the first group under the same conditions as JIECHUZHU,
                    ' and CalcTpArea4 reads girderColl5 and girderColl6 from it.
                    Case PropertyName.LIANJIEQIANG1
                        If boardType = 1.0# Then
                            If girderVisible AndAlso girderVisB = False AndAlso (Not boardObj Is Nothing) Then
                                CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                                girderVisB = True
                                OrderGirderParam(girderColl1)
                                OrderGirderParam(girderColl2)
                                OrderGirderParam(girderColl3)
                                OrderGirderParam(girderColl4)
                                OrderGirderParam(girderColl5)
                                OrderGirderParam(girderColl6)
                                OrderGirderParam(girderColl7)
                                OrderGirderParam(girderColl8)
                            End If
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea4(tpElevation, boardObj, girderColl5, girderColl6, boardType,
                                     formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpArea4(tpElevation, boardObj, girderColl5, girderColl6, boardType,
                                     formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)    ''vk<添加扣减面积>
                                CalcTpArea4(tpElevation, boardObj, girderColl5, girderColl6, boardType,
                                     formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)    ''vk<添加扣减面积>
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' The DINGGIRD1, DING1 and DINGZHU1 cards need only a board to build both
                    ' girder groups; there is no factor or girderVisible check.
                    Case PropertyName.DINGGIRD1, PropertyName.DING1, PropertyName.DINGZHU1 ''"顶梁"
                        If Not girderVisB AndAlso (Not boardObj Is Nothing) Then
                            CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                            girderVisB = True
                            OrderGirderParam(girderColl1)
                            OrderGirderParam(girderColl2)
                            OrderGirderParam(girderColl3)
                            OrderGirderParam(girderColl4)
                            OrderGirderParam(girderColl5)
                            OrderGirderParam(girderColl6)
                            OrderGirderParam(girderColl7)
                            OrderGirderParam(girderColl8)
                        End If
                        If Not girderVisB1 AndAlso (Not boardObj Is Nothing) Then
                            CalcGriderParam1(colWall, colAllGirder, colPole, boardObj, girderColl9, girderColl10, girderColl11, girderColl12, girderColl13, girderColl14)
                            girderVisB1 = True
                            OrderGirderParam(girderColl9)
                            OrderGirderParam(girderColl10)
                            OrderGirderParam(girderColl11)
                            OrderGirderParam(girderColl12)
                            OrderGirderParam(girderColl13)
                            OrderGirderParam(girderColl14)
                        End If
                        ' If girderColl1, girderColl2, girderColl11 and girderColl12 are all
                        ' empty, the card falls back to GetDedectionsCheckContent. The calc below
                        ' then reads girderColl3 to girderColl6.
                        If girderColl1.Count = 0 AndAlso girderColl2.Count = 0 AndAlso girderColl11.Count = 0 AndAlso girderColl12.Count = 0 Then
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        Else
                            ' resultArea is cleared so CalcTpGirderArea starts from a 0 result and
                            ' an empty formula.
                            resultArea.result = 0
                            resultArea.formula = ""
                            If PubModule.isQDDERule Then
                                Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                                ' Unlike the other cards, the single-result branch here depends
                                ' only on the rule being found, not on the area thresholds,
                                ' because the girder calc takes no hole or pole areas.
                                If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) Then ''vk<获取当前图元当前构件相关的清单规则>
                                    CalcTpGirderArea(girderColl3, girderColl4, girderColl5, girderColl6, formulaJS1, resultArea, CardName)
                                    areaPlyResult.Add(resultArea, CardName)
                                    deAreaPlyResult.Add(resultArea, CardName)
                                Else
                                    CalcTpGirderArea(girderColl3, girderColl4, girderColl5, girderColl6, formulaJS1, resultArea, CardName)
                                    CalcTpGirderArea(girderColl3, girderColl4, girderColl5, girderColl6, formulaJS, resultArea1, CardName)
                                    areaPlyResult.Add(resultArea, CardName)
                                    deAreaPlyResult.Add(resultArea1, CardName)
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            End If
                        End If
                    ' DINGMIAN measures a length with GetXFLen and multiplies it by spacing values
                    ' configured under JIANJU. It stores one result per paired key, as nested
                    ' collections, in both result collections.
                    Case PropertyName.DINGMIAN '''"顶面"
                        Dim deAreaAddResult As New Collection
                        Dim areaAddResult As New Collection
                        If PubModule.isQDDERule Then
                            Dim xfLenList As New Collection
                            Dim xfLen As Double = GetXFLen(curEle, CurGraphy, xfLenList) ''vk<获取顶（墙）的长度>
                            Dim areaAddValues As Collection = Nothing
                            Dim deAreaAddValues As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, CardName, PropertyName.JIANJU, areaAddValues, deAreaAddValues)
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) Then ''vk<获取当前图元当前构件相关的清单规则>
                                Dim calcedList As New Collection
                                If areaAddValues.Count > 0 Then
                                    For i As Integer = 1 To areaAddValues.Count Step 2
                                        If calcedList.Contains(CStr(areaAddValues(i))) Then
                                            Dim cachedResult As CalcResult = CType(calcedList(areaAddValues(i)), CalcResult)
                                            areaAddResult.Add(cachedResult.Copy, CStr(areaAddValues(i + 1)))
                                        Else
                                            ' The spacing is used as given, not multiplied by 1000
                                            ' as in WSJMTJSJ.
                                            Dim spacing As Double = CDbl(areaAddValues(i))
                                            CalcTpXFArea(xfLen, spacing, xfLenList, formulaJS1, resultArea1, CardName)
                                            areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                            calcedList.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                        End If
                                    Next
                                End If
                                If deAreaAddValues.Count > 0 Then
                                    For i As Integer = 1 To deAreaAddValues.Count Step 2
                                        If calcedList.Contains(CStr(deAreaAddValues(i))) Then
                                            Dim cachedResult As CalcResult = CType(calcedList(deAreaAddValues(i)), CalcResult)
                                            deAreaAddResult.Add(cachedResult.Copy, CStr(deAreaAddValues(i + 1)))
                                        Else
                                            Dim spacing As Double = CDbl(deAreaAddValues(i))
                                            CalcTpXFArea(xfLen, spacing, xfLenList, formulaJS1, resultArea, CardName)
                                            deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                            calcedList.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                        End If
                                    Next
                                End If
                                areaPlyResult.Add(areaAddResult, CardName)
                                deAreaPlyResult.Add(deAreaAddResult, CardName)
                            Else
                                Dim calcedList1 As New Collection
                                If areaAddValues.Count > 0 Then
                                    For i As Integer = 1 To areaAddValues.Count Step 2
                                        If calcedList1.Contains(CStr(areaAddValues(i))) Then
                                            Dim cachedResult As CalcResult = CType(calcedList1(areaAddValues(i)), CalcResult)
                                            areaAddResult.Add(cachedResult.Copy, CStr(areaAddValues(i + 1)))
                                        Else
                                            Dim spacing As Double = CDbl(areaAddValues(i))
                                            CalcTpXFArea(xfLen, spacing, xfLenList, formulaJS1, resultArea1, CardName)
                                            areaAddResult.Add(resultArea1.Copy, CStr(areaAddValues(i + 1)))
                                            calcedList1.Add(resultArea1.Copy, CStr(areaAddValues(i)))
                                        End If
                                    Next
                                End If
                                Dim calcedList2 As New Collection
                                If deAreaAddValues.Count > 0 Then
                                    For i As Integer = 1 To deAreaAddValues.Count Step 2
                                        If calcedList2.Contains(CStr(deAreaAddValues(i))) Then
                                            Dim cachedResult As CalcResult = CType(calcedList2(deAreaAddValues(i)), CalcResult)
                                            deAreaAddResult.Add(cachedResult.Copy, CStr(deAreaAddValues(i + 1)))
                                        Else
                                            Dim spacing As Double = CDbl(deAreaAddValues(i))
                                            CalcTpXFArea(xfLen, spacing, xfLenList, formulaJS, resultArea, CardName)
                                            deAreaAddResult.Add(resultArea.Copy, CStr(deAreaAddValues(i + 1)))
                                            calcedList2.Add(resultArea.Copy, CStr(deAreaAddValues(i)))
                                        End If
                                    Next
                                End If
                                areaPlyResult.Add(areaAddResult, CardName)
                                deAreaPlyResult.Add(deAreaAddResult, CardName)
                            End If
                        Else
                            ' With isQDDERule off, DINGMIAN still computes its values here.
                            ' GetQDAddValue spacings feed deAreaPlyResult and GetItemAddValue
                            ' spacings feed areaPlyResult, with no caching.
                            Dim xfLenList As New Collection
                            Dim xfLen As Double = GetXFLen(curEle, CurGraphy, xfLenList) ''vk<获取顶（墙）的长度>
                            Dim QDAddspacing As Double = 0.0#
                            Dim qdaddvalueList As Collection = GetQDAddValue(MemoryProperDataClass.CurType, CardName, PropertyName.JIANJU)
                            Dim ItemaddValue As Double = 0.0#
                            Dim itemaddvaluelist As Collection = GetItemAddValue(MemoryProperDataClass.CurType, CardName, PropertyName.JIANJU)
                            If qdaddvalueList.Count > 0 Then
                                For i As Integer = 1 To qdaddvalueList.Count Step 2
                                    QDAddspacing = CDbl(qdaddvalueList.Item(i))
                                    resultArea.formula = ""
                                    resultArea.result = 0
                                    ' Each result is length times spacing divided by 1000 twice,
                                    ' and the formula shows both values divided by 1000. A length
                                    ' of 6000 and a spacing of 200 give 1.2, shown as 6 and 0.2
                                    ' joined by PubModule.ridus.
                                    resultArea.formula = PropertyName.JIANJIXIAN & ":(" & CTDbl(xfLen / 1000.0#) & PubModule.ridus & CTDbl(QDAddspacing / 1000.0#)
                                    resultArea.result = (xfLen * QDAddspacing) / 1000.0# / 1000.0#
                                    ' resultArea is reused for every spacing, so a Copy is stored
                                    ' each time.
                                    deAreaAddResult.Add(resultArea.Copy, CStr(qdaddvalueList.Item(i + 1)))
                                Next
                            End If
                            If itemaddvaluelist.Count > 0 Then
                                For i As Integer = 1 To itemaddvaluelist.Count Step 2
                                    ItemaddValue = CDbl(itemaddvaluelist.Item(i))
                                    resultArea1.formula = ""
                                    resultArea1.result = 0
                                    resultArea1.formula = PropertyName.JIANJIXIAN & ":(" & CTDbl(xfLen / 1000.0#) & PubModule.ridus & CTDbl(ItemaddValue / 1000.0#)
                                    resultArea1.result = (xfLen * ItemaddValue) / 1000.0# / 1000.0#
                                    areaAddResult.Add(resultArea1.Copy, CStr(itemaddvaluelist.Item(i + 1)))
                                Next
                            End If
                            areaPlyResult.Add(areaAddResult, CardName)
                            deAreaPlyResult.Add(deAreaAddResult, CardName)
                        End If
                    ' DINGQIANG builds the second group first and then the first, each only when a
                    ' board exists. CalcTpArea5 reads girderColl11 and girderColl12 from the
                    ' second group and girderColl6 from the first.
                    Case PropertyName.DINGQIANG  '''"顶墙"
                        If Not girderVisB1 AndAlso (Not boardObj Is Nothing) Then
                            CalcGriderParam1(colWall, colAllGirder, colPole, boardObj, girderColl9, girderColl10, girderColl11, girderColl12, girderColl13, girderColl14)
                            girderVisB1 = True
                            OrderGirderParam(girderColl9)
                            OrderGirderParam(girderColl10)
                            OrderGirderParam(girderColl11)
                            OrderGirderParam(girderColl12)
                            OrderGirderParam(girderColl13)
                            OrderGirderParam(girderColl14)
                        End If
                        If Not girderVisB AndAlso (Not boardObj Is Nothing) Then
                            CalcGriderParam(colWall, colAllGirder, colPole, boardObj, girderColl1, girderColl2, girderColl3, girderColl4, girderColl5, girderColl6, girderColl7, girderColl8)
                            girderVisB = True
                            OrderGirderParam(girderColl1)
                            OrderGirderParam(girderColl2)
                            OrderGirderParam(girderColl3)
                            OrderGirderParam(girderColl4)
                            OrderGirderParam(girderColl5)
                            OrderGirderParam(girderColl6)
                            OrderGirderParam(girderColl7)
                            OrderGirderParam(girderColl8)
                        End If
                        If PubModule.isQDDERule Then
                            Dim formulaJS1 As ArrayList = Nothing, formulaJS As ArrayList = Nothing
                            If GetUserDefineRule(classname, CardName, formulaJS1, formulaJS) AndAlso Abs(WMMinArea - wmMaxArea) < PRECISION Then
                                CalcTpArea5(tpElevation, girderColl11, girderColl12, girderColl6, boardType, formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea, CardName)
                            Else
                                CalcTpArea5(tpElevation, girderColl11, girderColl12, girderColl6, boardType, formulaJS1, holeArea1, wmArea1, BeamGridList1, resultArea, CardName)
                                CalcTpArea5(tpElevation, girderColl11, girderColl12, girderColl6, boardType, formulaJS, holeArea2, wmArea2, BeamGridList2, resultArea1, CardName)
                                areaPlyResult.Add(resultArea, CardName)
                                deAreaPlyResult.Add(resultArea1, CardName)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, cgridList, MemoryProperDataClass.CurType, CardName, resultArea)
                            areaPlyResult.Add(resultArea, CardName)
                            deAreaPlyResult.Add(resultArea, CardName)
                        End If
                    ' Any other card name zeroes resultArea but adds nothing, so it gets no entry
                    ' in either collection.
                    Case Else
                        resultArea.formula = ""
                        resultArea.result = 0
                End Select
            End If
        Next
        ' The collected results become final results only when isQDDERule is on. With it off,
        ' nothing here reads areaPlyResult or deAreaPlyResult after the loop.
        If isQDDERule Then
            ' areaPlyResult is processed in ZDYDE mode and deAreaPlyResult in ZDYQD mode before
            ' both go together to GetQDResult. GetEnterpriseResult then receives only
            ' deAreaPlyResult.
            GetItemResult(areaPlyResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(deAreaPlyResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(areaPlyResult, deAreaPlyResult)
            GetEnterpriseResult(deAreaPlyResult)
        End If
    End Sub

End Class
