' Computes the quantity results for the current element `curEle` and stores them in two parallel
' collections keyed by label, one for each precision (`DedMcmPRECISION` and `DedMcmPRECISIONQD`).
' It first gathers geometry at both precisions: related walls, the extended graphics block, and
' the side face and solid for non-rectangular walls. It then reads 14-field parameter records from
' `GetTbwcParam` and totals them into lengths, areas, deductions and door/window opening lists.
' Next it walks every applied label of the current type and builds a `CalcResult` for each label,
' either through `CalcTWallBaoWenArea`/`CalcTWallBaoWenVol` or through inline arithmetic on
' openings and rule-driven deductions. Finally it passes both collections to `GetItemResult`,
' `GetQDResult` and `GetEnterpriseResult`, in that order.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CPTCalc.btFy13pd5uf4WC4h18
Imports ElevationLib
Imports RevitLib
Imports CptLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算砖石外包墙面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcTBWC()

        ' `wallth` is not assigned anywhere else in this method. Any non-zero value it carries
        ' into the non-rectangular formulas further down therefore has to come from the
        ' `IsRectangularWall` call below.
        Dim wallth As Double = 0
        Dim wallLength As Double = 0

        ' The returned flag selects the calculation branch for the whole method. When it is False,
        ' side faces are built here, and several labels further down replace their opening or
        ' deduction formula with one based on `wallth`.
        Dim bRectangularWall As Boolean = IsRectangularWall(PubModule.m_doc, curEle, wallth, wallLength)

        ' Two separate check-id holders, one per precision. Later steps read their ID lists
        ' (`colMCD`, `colPoleSide`, `colWall`, `colBoard`, `colgirder`) to record which related
        ' elements took part in each result.
        Dim tbQmCheckId As New QM3DCheckIdClass
        Dim tbQdcheckId As New QM3DCheckIdClass

        ' The same lookup runs twice, once with each precision value. This gives one wall list per
        ' precision, and each list then feeds its own graphics block and side face.
        Dim colWall As List(Of Wall) = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
        Dim colWallQD As List(Of Wall) = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISIONQD)

        ' The `CalcLen` values of these two blocks become the lengths used later. `WallZHTJX` is
        ' the rounded length of the first block, and `lenwdQD` is the unrounded length of the
        ' second block.
        Dim geoBaoWen As GraphicsBlock = GetDecExtendObj(curEle, BaoWenPly, DedMcmPRECISION, colWall, colWallLB, colLineBaowen)
        Dim geoBaoWenQD As GraphicsBlock = GetDecExtendObj(curEle, BaoWenPly, DedMcmPRECISIONQD, colWallQD, colWallLB, colLineBaowen)

        Dim DecSideFace As Face = Nothing
        Dim DecSideSolid As Solid = Nothing
        Dim DecSideFaceQD As Face = Nothing
        Dim DecSideSolidQD As Solid = Nothing

        ' For rectangular walls the side faces and solids stay Nothing. They are still passed on,
        ' as Nothing, to the area and volume helpers.
        If Not bRectangularWall Then
            DecSideFace = GetSideFace(colWall, DecSideSolid)
            DecSideFaceQD = GetSideFace(colWallQD, DecSideSolidQD)
        End If

        Dim colSubQQ As Collection = Nothing
        Dim colSubTJX As Collection = Nothing

        GetSubQQ(colSubQQ)
        GetSubTJX(colSubTJX)

        ' Variables without a suffix hold first-precision totals, and the `_QD` copies hold
        ' second-precision totals. Each total is zeroed or given a new collection again just
        ' before the record loops run.
        Dim WallZHTJX As Integer = 0
        Dim WallZHTJXDeduct As Double = 0
        Dim WallZHTJXDeductSub As Double = 0
        Dim WallZHMCM As Double = 0
        Dim WallZHMJ As Double = 0
        Dim WallThickness As Double = 0
        Dim WallHeight As Double = 0
        Dim colWindowsOpen As Collection = Nothing
        Dim colSubList As Collection = Nothing
        Dim colDoorOpen As Collection = Nothing
        Dim WallZHMJDeduct As Double = 0
        Dim WallZHTJXSub As Integer = 0
        Dim cmsub As String = Nothing
        Dim colSubInfoList As Collection = Nothing
        Dim colWindows As Collection = Nothing
        Dim colWindows_QD As Collection = Nothing
        Dim scdr As String = Nothing
        Dim WallZHMCMDeductSub As Double = 0
        Dim WallZHTJXDeduct_QD As Double = 0
        Dim WallZHTJXDeductSub_QD As Double = 0
        Dim WallZHMCM_QD As Double = 0
        Dim WallZHMJ_QD As Double = 0
        Dim WallThickness_QD As Double = 0
        Dim colWindowsOpen_QD As Collection = Nothing
        Dim colSubList_QD As Collection = Nothing
        Dim colDoorOpen_QD As Collection = Nothing
        Dim WallZHMJDeduct_QD As Double = 0
        Dim WallZHTJXSub_QD As Integer = 0
        Dim cmsub_QD As String = Nothing
        Dim colSubInfoList_QD As Collection = Nothing
        Dim scdr_QD As String = Nothing
        Dim WallZHMCMDeductSub_QD As Double = 0
        ' The bay window area and characteristic are computed once and passed unchanged into every
        ' area and volume call for both precisions.
        Dim bayWindowArea As Double = 0
        Dim bayWindowCharacteristic As String = ""
        Dim DoorCount As Integer = 0
        Dim DoorCount_QD As Integer = 0

        SubBayWindows(curEle, colBayWindow, bayWindowArea, bayWindowCharacteristic)

        ' This first height read only serves the early-return test below. It is read again from
        ' the element after the record loops.
        WallHeight = GetWallHeight(PubModule.m_doc, curEle)

        '获取计算需要的参数
        If DedMcmPRECISION = DedMcmPRECISIONQD Then

            '获取幅类细分系数
            GetTbwcParam(geoBaoWen, tbQmCheckId, colWall, cmsub, colSubInfoList, scdr, colWindows)
            ' When both precisions are equal, the parameters are gathered only once and shared.
            ' `colSubInfoList_QD` then refers to the same record collection, so the second loop
            ' totals the same records, while `colWindows_QD` stays Nothing.
            tbQdcheckId = tbQmCheckId
            cmsub_QD = cmsub
            colSubInfoList_QD = colSubInfoList
            scdr_QD = scdr

        Else
            '获取幅类细分系数
            GetTbwcParam(geoBaoWen, tbQmCheckId, colWall, cmsub, colSubInfoList, scdr, colWindows)
            ' With different precisions, each block and wall list is analysed separately. Each
            ' call fills its own check ids, `cmsub`, `scdr`, window collection and record list.
            GetTbwcParam(geoBaoWenQD, tbQdcheckId, colWallQD, cmsub_QD, colSubInfoList_QD, scdr_QD, colWindows_QD)
        End If

        '2）幅类构件
        '幅宽,表面积细分系数,细分名称,表面积,体积,坡度,洞口,细分,LOFT值，墙的长度
        WallZHTJX = 0
        WallZHTJXDeduct = 0
        WallZHTJXDeductSub = 0
        WallZHMCM = 0
        WallZHMJ = 0
        WallZHTJXSub = 0
        WallZHMJDeduct = 0
        WallZHMCMDeductSub = 0
        ' New, empty collections are created so the loops below only append the opening and
        ' sub-item records of this element.
        colSubList = New Collection
        colWindowsOpen = New Collection
        colDoorOpen = New Collection

        WallZHTJXDeduct_QD = 0
        WallZHTJXDeductSub_QD = 0
        WallZHMCM_QD = 0
        WallZHMJ_QD = 0
        WallZHTJXSub_QD = 0
        WallZHMJDeduct_QD = 0
        WallZHMCMDeductSub_QD = 0
        colSubList_QD = New Collection
        colWindowsOpen_QD = New Collection
        colDoorOpen_QD = New Collection

        ' A zero or negative height ends the method before any result collection is built or
        ' handed on. In that case nothing is reported for this element.
        If WallHeight <= 0 Then Return
        ' The record list must hold a whole number of 14-field records, or an index past its end
        ' is read. It must also not be Nothing, because reading `.Count` would then throw.
        For i As Integer = 1 To colSubInfoList.Count Step 14

            ' `CInt` rounds each field to the nearest integer, with halves going to even, before
            ' adding. For example, area fields of 1200.4 and 800.6 add up as 1200 + 801 = 2001.
            WallZHTJX = WallZHTJX + CInt(colSubInfoList(i))
            WallZHTJXDeduct = WallZHTJXDeduct + CDbl(colSubInfoList(i + 1))
            ' Height and thickness are overwritten rather than summed, so after the loop they hold
            ' the values of the last record.
            WallHeight = CInt(colSubInfoList(i + 2))
            WallThickness = CInt(colSubInfoList(i + 3))
            WallZHMJ = WallZHMJ + CInt(colSubInfoList(i + 4))

            ' Each record carries a nested sub-item collection in field 6. Its entries are
            ' flattened into one combined list, and a Nothing entry is simply skipped.
            Dim colSub1 As Collection = colSubInfoList(i + 5)
            If Not colSub1 Is Nothing Then

                For k As Integer = 1 To colSub1.Count
                    colSubList.Add(colSub1.Item(k))
                Next
            End If

            WallZHTJXSub = WallZHTJXSub + CInt(colSubInfoList(i + 6))
            ' `DoorCount` is also overwritten per record, so only the last record's value remains.
            DoorCount = CInt(colSubInfoList(i + 7))

            ' The door records are flattened in order. The door branches further down read them
            ' back four fields at a time, so each door must contribute exactly four entries.
            Dim colDoor1 As Collection = colSubInfoList(i + 8)

            If Not colDoor1 Is Nothing Then

                For j As Integer = 1 To colDoor1.Count
                    colDoorOpen.Add(colDoor1.Item(j))
                Next

            End If

            ' The window records are flattened the same way, but the later loops read them five
            ' fields at a time.
            Dim colWindow1 As Collection = colSubInfoList(i + 9)

            If Not colWindow1 Is Nothing Then

                For k As Integer = 1 To colWindow1.Count

                    colWindowsOpen.Add(colWindow1.Item(k))

                Next

            End If

            ' Fields 11 to 14 are summed as `Double` without rounding, unlike fields 1, 5 and 7,
            ' which go through `CInt`.
            WallZHMJDeduct = WallZHMJDeduct + CDbl(colSubInfoList(i + 10))

            WallZHMCMDeductSub = WallZHMCMDeductSub + CDbl(colSubInfoList(i + 11))

            WallZHTJXDeductSub = WallZHTJXDeductSub + CDbl(colSubInfoList(i + 12))

            WallZHMCM = WallZHMCM + CDbl(colSubInfoList(i + 13))

        Next

        ' The second-precision loop reads the same record layout but skips fields 1 and 3. Its
        ' length comes from `lenwdQD`, and the height is shared with the first precision.
        For i As Integer = 1 To colSubInfoList_QD.Count Step 14

            WallZHTJXDeduct_QD = WallZHTJXDeduct_QD + CDbl(colSubInfoList_QD(i + 1))
            WallThickness_QD = CInt(colSubInfoList_QD(i + 3))
            WallZHMJ_QD = WallZHMJ_QD + CInt(colSubInfoList_QD(i + 4))

            Dim colSub1 As Collection = colSubInfoList_QD(i + 5)
            If Not colSub1 Is Nothing Then

                For j As Integer = 1 To colSub1.Count
                    colSubList_QD.Add(colSub1.Item(j))
                Next

            End If

            WallZHTJXSub_QD = WallZHTJXSub_QD + CInt(colSubInfoList_QD(i + 6))
            DoorCount_QD = CInt(colSubInfoList_QD(i + 7))

            Dim colDoor1 As Collection = colSubInfoList_QD(i + 8)
            If Not colDoor1 Is Nothing Then

                For j As Integer = 1 To colDoor1.Count
                    colDoorOpen_QD.Add(colDoor1.Item(j))
                Next

            End If
            Dim colWindow1 As Collection = colSubInfoList_QD(i + 9)

            If Not colWindow1 Is Nothing Then

                For k As Integer = 1 To colWindow1.Count

                    colWindowsOpen_QD.Add(colWindow1.Item(k))

                Next

            End If

            WallZHMJDeduct_QD = WallZHMJDeduct_QD + CDbl(colSubInfoList_QD(i + 10))

            WallZHMCMDeductSub_QD = WallZHMCMDeductSub_QD + CDbl(colSubInfoList_QD(i + 11))
            WallZHTJXDeductSub_QD = WallZHTJXDeductSub_QD + CDbl(colSubInfoList_QD(i + 12))
            WallZHMCM_QD = WallZHMCM_QD + CDbl(colSubInfoList_QD(i + 13))

        Next


        '面层材料
        WallZHTJX = CInt(geoBaoWen.CalcLen)

        ' The line above replaces the summed field-1 total with the rounded `CalcLen` of the first
        ' block. The second precision keeps its block length as an unrounded `Double`.
        Dim lenwdQD As Double = geoBaoWenQD.CalcLen

        ' The height is re-read from the element, replacing the last-record value taken in the
        ' first loop. Every formula below uses this value for both precisions.
        WallHeight = GetWallHeight(PubModule.m_doc, curEle)

        ' These are all labels defined for the current type. Each one gets a `CalcResult`, or a
        ' collection of results, added under its own key.
        Dim colWalls As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResult As New Collection
        Dim colResult_QD As New Collection
        Dim sCurLabel As String = MemoryProperDataClass.CurType
        ' Only labels found in this applied-count collection are calculated. All others are
        ' skipped by the `Continue For` below.
        Dim colAppliedCount As Collection = GetAppliedCountItem()
        Dim sCharacteristic As String = ""
        ' The characteristic text is built once before the loop, then attached to every result. It
        ' combines the element's own characteristics, a property read from the element type, the
        ' formatted `BaoWenPly` and the element annotation.
        AddCharacteristic(curEle, sCharacteristic)

        Dim tbFjid As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), PubModule.m_doc)
        AddCharacteristic(kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), tbFjid, sCharacteristic)
        AddCharacteristic(kgbOBx7BanbFa22Hp9.ol99ukmDA(4548), CTDbl(BaoWenPly), sCharacteristic)
        AddAnnotation(curEle, sCharacteristic)

        ' The `Collection.Add` calls inside this loop use `sLabel` as the key. A label appearing
        ' twice in `colWalls` would therefore make the second `Add` throw an `ArgumentException`.
        For Each sLabel As String In colWalls


            If Not colAppliedCount.Contains(sLabel) Then Continue For '只计算已套价定额

            ' Each label starts from a fresh pair of results sharing the same characteristic and
            ' remark. `GetIntWallpfid` is called separately for each of them.
            Dim oResult As New CptLib.CalcResult With {.characteristic = sCharacteristic,
                                                       .remark = GetRemark(curEle, curValue.cptClass, sLabel)}

            '当前套价定额的序号 

            oResult.pfid = GetIntWallpfid()


            Dim oResult_QD As New CptLib.CalcResult With {.characteristic = sCharacteristic,
                                                          .remark = GetRemark(curEle, curValue.cptClass, sLabel)}

            ' `colItemIndex` collects the IDs of related elements for this label only. Keying each
            ' entry by its ID string lets the `Contains` checks skip duplicates across the
            ' different check-id lists.
            Dim colItemIndex As New Collection
            oResult_QD.pfid = GetIntWallpfid()


            Select Case sLabel

                ' For this group of labels, the remark first gets a suffix that depends on whether
                ' the current graphic is a polyline block or an arc block. The value itself comes
                ' entirely from `CalcTWallBaoWenArea`.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(5918), kgbOBx7BanbFa22Hp9.ol99ukmDA(6458), kgbOBx7BanbFa22Hp9.ol99ukmDA(6470), kgbOBx7BanbFa22Hp9.ol99ukmDA(6492), kgbOBx7BanbFa22Hp9.ol99ukmDA(6518) '体积、表面积
                    oResult.formula = ""
                    oResult.result = 0
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        oResult.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6368)
                        oResult_QD.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6368)
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        oResult.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6378)
                        oResult_QD.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6378)
                    End If
                    Dim dFormulaChangDu As ArrayList = Nothing
                    Dim dFormulaChangDuQD As ArrayList = Nothing
                    ' `GetUserDefineRule` always runs, because it is on the left of `AndAlso`, and
                    ' it fills both formula lists. A single shared calculation happens only when
                    ' it returns True and both precisions are equal.
                    If GetUserDefineRule(sCurLabel, sLabel, dFormulaChangDu, dFormulaChangDuQD) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then '用户自定义计算规则
                        CalcTWallBaoWenArea(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, bRectangularWall, dFormulaChangDu, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                            , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                            DedMcmPRECISION, oResult, sLabel)
                        ' The same result is added under the label to both collections, so both
                        ' precisions report identical values for this label.
                        colResult.Add(oResult, sLabel)
                        colResult_QD.Add(oResult, sLabel)
                    Else

                        ' Otherwise each precision is calculated with its own geometry, totals,
                        ' openings, check ids and formula list. The second call uses `lenwdQD` in
                        ' place of `WallZHTJX`.
                        CalcTWallBaoWenArea(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, bRectangularWall, dFormulaChangDu, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                            , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                            DedMcmPRECISION, oResult, sLabel)
                        CalcTWallBaoWenArea(DecSideSolidQD, DecSideFaceQD, geoBaoWenQD, wallth, lenwdQD, WallHeight, bRectangularWall, dFormulaChangDuQD, WallZHTJXDeduct_QD, WallZHTJXDeductSub_QD, WallThickness_QD, WallZHMJDeduct_QD _
                                            , scdr_QD, WallZHMCM_QD, WallZHMJ_QD, cmsub_QD, colDoorOpen_QD, colWindowsOpen_QD, colWindows_QD, bayWindowArea, bayWindowCharacteristic, tbQdcheckId,
                                            DedMcmPRECISIONQD, oResult_QD, sLabel)
                        colResult.Add(oResult, sLabel)
                        colResult_QD.Add(oResult_QD, sLabel)
                    End If

                ' Here, each precision's area result goes through `GetXsPly`. The collections it
                ' builds are stored in place of a single `CalcResult`, so entries in the result
                ' collections can be either a result or a collection.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6190) '表面积

                    oResult.formula = ""
                    oResult.result = 0
                    Dim colItem As New Collection
                    Dim colValue As New Collection
                    Dim dFormulaChangDu As ArrayList = Nothing
                    Dim dFormulaChangDuQD As ArrayList = Nothing
                    If GetUserDefineRule(sCurLabel, sLabel, dFormulaChangDu, dFormulaChangDuQD) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then '用户自定义计算规则
                        CalcTWallBaoWenArea(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, bRectangularWall, dFormulaChangDu, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                            , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                            DedMcmPRECISION, oResult, sLabel)
                        ' With a user rule and equal precisions, the second-precision result
                        ' becomes a copy of the first rather than being calculated again.
                        oResult_QD = oResult.Copy
                    Else

                        CalcTWallBaoWenArea(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, bRectangularWall, dFormulaChangDu, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                            , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                            DedMcmPRECISION, oResult, sLabel)
                        CalcTWallBaoWenArea(DecSideSolidQD, DecSideFaceQD, geoBaoWenQD, wallth, lenwdQD, WallHeight, bRectangularWall, dFormulaChangDuQD, WallZHTJXDeduct_QD, WallZHTJXDeductSub_QD, WallThickness_QD, WallZHMJDeduct_QD _
                                            , scdr_QD, WallZHMCM_QD, WallZHMJ_QD, cmsub_QD, colDoorOpen_QD, colWindowsOpen_QD, colWindows_QD, bayWindowArea, bayWindowCharacteristic, tbQdcheckId,
                                            DedMcmPRECISIONQD, oResult_QD, sLabel)
                    End If
                    ' `GetXsPly` receives both results plus the characteristic, and it fills
                    ' `colItem` and `colValue`. `colValue` goes into the first collection and
                    ' `colItem` into the second.
                    GetXsPly(sLabel, oResult, oResult_QD, colItem, colValue, sCharacteristic)
                    colResult.Add(colValue, sLabel)
                    colResult_QD.Add(colItem, sLabel)


                ' This branch totals door and window opening areas from the flattened opening
                ' lists. It only produces a value when `IsUserDefineRule` is set and the wall is
                ' rectangular; otherwise the result stays 0 with an empty formula.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6080), kgbOBx7BanbFa22Hp9.ol99ukmDA(6094) '周长
                    Dim weijia As New Collection
                    Dim weijianum As New Collection
                    Dim qd2 As Double = 0.0
                    Dim colDoorWind2len As Collection = Nothing
                    Dim colDoorWind2num As Collection = Nothing
                    oResult.formula = ""
                    oResult.result = 0
                    colDoorWind2len = New Collection
                    colDoorWind2num = New Collection
                    If Not colDoorOpen Is Nothing AndAlso colDoorOpen.Count > 0 Then

                        ' Each door record has four fields: the fourth added here is half the
                        ' difference of fields 1 and 3. For example, 1200 and 1000 give (1200 -
                        ' 1000) / 2 = 100.
                        For K As Integer = 1 To colDoorOpen.Count Step 4

                            qd2 = (colDoorOpen(K) - colDoorOpen(K + 2)) / 2
                            colDoorWind2len.Add(colDoorOpen(K))
                            colDoorWind2len.Add(colDoorOpen(K + 1))
                            colDoorWind2len.Add(colDoorOpen(K + 2))
                            colDoorWind2len.Add(qd2)

                        Next
                    End If


                    If Not colWindowsOpen Is Nothing AndAlso colWindowsOpen.Count > 0 Then

                        ' Each window record has five fields. The same half-difference is inserted
                        ' as field 4, and the original fourth field moves to field 5.
                        For K As Integer = 1 To colWindowsOpen.Count Step 5

                            qd2 = (colWindowsOpen(K) - colWindowsOpen(K + 2)) / 2
                            colDoorWind2num.Add(colWindowsOpen(K))
                            colDoorWind2num.Add(colWindowsOpen(K + 1))
                            colDoorWind2num.Add(colWindowsOpen(K + 2))
                            colDoorWind2num.Add(qd2)
                            colDoorWind2num.Add(colWindowsOpen(K + 3))

                        Next
                    End If

                    ' Both formula strings are built before the user-rule check, but they are only
                    ' used inside it.
                    Dim formula As String = ReturnDoorFormula(colDoorWind2len)
                    Dim formula2 As String = ReturnWindowFormula(colDoorWind2num)
                    If IsUserDefineRule Then

                        If Not colDoorWind2len Is Nothing Then

                            For k As Integer = 1 To colDoorWind2len.Count Step 4
                                ' A door adds field 4 × field 2, with each factor scaled by
                                ' 1/1000. Using the example above with field 2 = 2100, this gives
                                ' 100/1000 × 2100/1000 = 0.21. `CInt` rounds a half-difference
                                ' such as 100.5 down to 100.
                                oResult.result += CInt(colDoorWind2len(k + 3)) / 1000 * CInt(colDoorWind2len(k + 1)) / 1000

                            Next

                            ' The last character of the door formula text is dropped. The text is
                            ' then wrapped in one of two prefix/suffix pairs, depending on whether
                            ' the door text is longer than 15 characters.
                            If formula.Length > 0 Then
                                If formula.Length > 15 Then
                                    oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6388) & formula.Substring(0, formula.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5244)
                                Else
                                    oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6400) & formula.Substring(0, formula.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                End If
                            End If
                        End If
                        If Not colDoorWind2num Is Nothing Then

                            For k As Integer = 1 To colDoorWind2num.Count Step 5
                                ' A window adds field 4 × (field 2 − field 5), with each term
                                ' scaled by 1/1000. For example, 1500, 1800, 1300 and 900 give a
                                ' half-difference of 100 and 0.1 × (1.8 − 0.9) = 0.09.
                                oResult.result += CInt(colDoorWind2num(k + 3)) / 1000 * (CInt(colDoorWind2num(k + 1)) / 1000 - CInt(colDoorWind2num(k + 4)) / 1000)

                            Next

                            If formula2.Length > 0 Then

                                If formula.Length > 15 Then
                                    oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6410) & formula2.Substring(0, formula2.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                                Else
                                    oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6422) & formula2.Substring(0, formula2.Length - 1)
                                End If
                            End If

                        End If


                        ' One final character is removed when it equals the separator string, so
                        ' the formula does not end in a dangling separator.
                        If Not oResult.formula Is Nothing AndAlso oResult.formula.Length > 0 AndAlso oResult.formula.Substring(oResult.formula.Length - 1, 1) = kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then
                            oResult.formula = oResult.formula.Substring(0, oResult.formula.Length - 1)

                        End If
                        ' For non-rectangular walls the opening total is discarded, and this label
                        ' reports 0 with an empty formula.
                        If Not bRectangularWall Then

                            oResult.formula = ""
                            oResult.result = 0

                        End If
                    End If

                    '设置TYPENAME
                    For Each DoorID As Integer In tbQmCheckId.colMCD
                        ' Door and window IDs are recorded whether or not a user rule applies.
                        ' `GetDedectionsCheckContent` then receives them with the result.
                        If Not colItemIndex.Contains(DoorID) Then
                            colItemIndex.Add(DoorID, DoorID.ToString)
                        End If
                    Next

                    ' Every branch calls `GetDedectionsCheckContent` with the label's collected
                    ' IDs before storing the result. In the `Case Else` branch the ID collection
                    ' is empty.
                    GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult)

                    colResult.Add(oResult, sLabel)
                    colResult_QD.Add(oResult, sLabel)

                ' This deduction label computes (length + added length − two subtracted lengths) ×
                ' (height − thickness) − area, then divides by 1000 twice. Each term is non-zero
                ' only when the user rule contains its token.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6534), kgbOBx7BanbFa22Hp9.ol99ukmDA(6554) '扣默认面层
                    oResult.formula = ""
                    oResult.result = 0
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        oResult.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6368)

                    ElseIf TypeOf CurGraphy Is ArcBlock Then

                        oResult.remark += kgbOBx7BanbFa22Hp9.ol99ukmDA(6378)

                    End If

                    If IsUserDefineRule Then
                        ' This overload returns the rule as a list of tokens. When the list is
                        ' Nothing or empty, every term stays 0, so the result reduces to
                        ' `WallZHTJX` × `WallHeight` / 1,000,000.
                        Dim dFormulaJianGuiZe As ArrayList = GetUserDefineRule(sCurLabel, sLabel)
                        Dim jiandaoTJX As Double = 0.0
                        Dim jiandaoTJ As Double = 0.0
                        Dim jiandaoMJ As Double = 0.0
                        Dim jiandaoScdr As String = String.Empty
                        Dim hbhtjx As Double = 0.0
                        Dim hbmj As Double = 0.0
                        If Not dFormulaJianGuiZe Is Nothing AndAlso dFormulaJianGuiZe.Count > 0 Then

                            ' Each token found switches on one total from the record loops and
                            ' records the IDs from the matching check-id list. The same token
                            ' order is used again in the later label branch that repeats this
                            ' logic.
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then

                                jiandaoTJX = WallZHTJXDeduct
                                For Each pid As Integer In tbQmCheckId.colPoleSide
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next
                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then

                                hbhtjx = WallZHTJXDeductSub
                                For Each pid As Integer In tbQmCheckId.colWall
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4710)) Then

                                hbmj = WallZHMCM
                                For Each pid As Integer In tbQmCheckId.colWall
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then

                                jiandaoMJ = WallZHMJ
                                jiandaoScdr = cmsub
                                For Each pid As Integer In tbQmCheckId.colMCD
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            ' Either of these two tokens sets the height deduction to the last
                            ' record's wall thickness.
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) OrElse dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) Then

                                jiandaoTJ = WallThickness
                                For Each pid As Integer In tbQmCheckId.colBoard
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            ' These four tokens only add the `colgirder` IDs to the check list.
                            ' They contribute no term to the numeric result.
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5648)) OrElse
                                dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5656)) OrElse
                                dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5670)) OrElse dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5462)) Then
                                For Each pid As Integer In tbQmCheckId.colgirder
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next
                            End If

                        End If
                        ' For non-rectangular walls the formula is replaced with a prefix followed
                        ' by `wallth`, and the result is `wallth` itself.
                        If Not bRectangularWall Then
                            oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(wallth)
                            oResult.result = wallth

                        Else
                            oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(WallZHTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(jiandaoTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4776) & CTDbl(hbhtjx / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4792) & CTDbl(hbmj / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl(WallHeight / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) & CTDbl(jiandaoTJ / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) & jiandaoScdr
                            ' Each factor is rounded with `CLng` before multiplying. For example,
                            ' 6000 + 200 − 0 − 300 = 5900 and 3000 − 120 = 2880, so 5900 × 2880 =
                            ' 16,992,000; subtracting 1,992,000 gives 15,000,000, and dividing by
                            ' 1000 twice gives 15.
                            oResult.result = (CLng(WallZHTJX + jiandaoTJX - hbhtjx - hbmj) * CLng(WallHeight - jiandaoTJ) - jiandaoMJ) / 1000 / 1000
                        End If
                    End If

                    GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult)

                    colResult.Add(oResult, sLabel)
                    colResult_QD.Add(oResult, sLabel)

                ' For these labels the calculation mirrors the first area group, but uses
                ' `CalcTWallBaoWenVol` and also passes `BaoWenPly`.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6576), kgbOBx7BanbFa22Hp9.ol99ukmDA(6598), kgbOBx7BanbFa22Hp9.ol99ukmDA(6624) '清单用到的参数
                    oResult.formula = ""
                    oResult.result = 0
                    Dim colItem As Collection = Nothing
                    Dim colValue As Collection = Nothing
                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, sLabel, kgbOBx7BanbFa22Hp9.ol99ukmDA(6432), colItem, colValue)

                    Dim dFormulachang As ArrayList = Nothing
                    Dim dFormulachangQD As ArrayList = Nothing
                    If GetUserDefineRule(sCurLabel, sLabel, dFormulachang, dFormulachangQD) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then '用户自定义计算规则

                        CalcTWallBaoWenVol(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, BaoWenPly, bRectangularWall, dFormulachang, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                           , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                           DedMcmPRECISION, oResult, sLabel)

                        colResult.Add(oResult, sLabel)
                        colResult_QD.Add(oResult, sLabel)
                    Else

                        ' When the shared-rule condition fails, each precision gets its own volume
                        ' result, and each result is stored in its own collection.
                        CalcTWallBaoWenVol(DecSideSolid, DecSideFace, geoBaoWen, wallth, WallZHTJX, WallHeight, BaoWenPly, bRectangularWall, dFormulachang, WallZHTJXDeduct, WallZHTJXDeductSub, WallThickness, WallZHMJDeduct _
                                           , scdr, WallZHMCM, WallZHMJ, cmsub, colDoorOpen, colWindowsOpen, colWindows, bayWindowArea, bayWindowCharacteristic, tbQmCheckId,
                                           DedMcmPRECISION, oResult, sLabel)
                        CalcTWallBaoWenVol(DecSideSolidQD, DecSideFaceQD, geoBaoWenQD, wallth, lenwdQD, WallHeight, BaoWenPly, bRectangularWall, dFormulachangQD, WallZHTJXDeduct_QD, WallZHTJXDeductSub_QD, WallThickness_QD, WallZHMJDeduct_QD _
                                           , scdr_QD, WallZHMCM_QD, WallZHMJ_QD, cmsub_QD, colDoorOpen_QD, colWindowsOpen_QD, colWindows_QD, bayWindowArea, bayWindowCharacteristic, tbQdcheckId,
                                           DedMcmPRECISIONQD, oResult_QD, sLabel)

                        colResult.Add(oResult, sLabel)
                        colResult_QD.Add(oResult_QD, sLabel)

                    End If

                ' This label yields one result per multiplier pair rather than a single value.
                ' Both collections of results are added even when no user rule applies, in which
                ' case they are empty.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6640) '粉刷面积
                    oResult.formula = ""
                    oResult.result = 0
                    Dim colitemqm As New Collection
                    Dim colValueqm As New Collection

                    Dim adwallstat As Integer = 0
                    ' Both lookups return flat pairs: an integer multiplier at odd positions and
                    ' the key string at the following even position. A collection of Nothing would
                    ' make the `.Count` checks below throw.
                    Dim dadcolResult As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, sLabel, kgbOBx7BanbFa22Hp9.ol99ukmDA(6432))
                    Dim adterStat As Integer = 0
                    Dim colItemAdd As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, sLabel, kgbOBx7BanbFa22Hp9.ol99ukmDA(6432))

                    If IsUserDefineRule Then
                        Dim dFormulaJianGuiZe As ArrayList = GetUserDefineRule(sCurLabel, sLabel)
                        Dim jiandaoTJX As Double = 0.0
                        Dim jiandaoTJ As Double = 0.0
                        Dim jiandaoMJ As Double = 0.0
                        Dim jiandaoScdr As String = String.Empty
                        Dim hbhtjx As Double = 0.0
                        Dim hbmj As Double = 0.0
                        If Not dFormulaJianGuiZe Is Nothing AndAlso dFormulaJianGuiZe.Count > 0 Then

                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then

                                jiandaoTJX = WallZHTJXDeduct
                                For Each pid As Integer In tbQmCheckId.colPoleSide
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next
                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then

                                hbhtjx = WallZHTJXDeductSub
                                For Each pid As Integer In tbQmCheckId.colWall
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4710)) Then

                                hbmj = WallZHMCM
                                For Each pid As Integer In tbQmCheckId.colWall
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then

                                jiandaoMJ = WallZHMJ
                                jiandaoScdr = cmsub
                                For Each pid As Integer In tbQmCheckId.colMCD
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) OrElse dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) Then

                                jiandaoTJ = WallThickness
                                For Each pid As Integer In tbQmCheckId.colBoard
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next

                            End If
                            If dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5648)) OrElse
                                dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5656)) OrElse
                                dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5670)) OrElse dFormulaJianGuiZe.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(5462)) Then
                                For Each pid As Integer In tbQmCheckId.colgirder
                                    If Not colItemIndex.Contains(pid) Then
                                        colItemIndex.Add(pid, pid.ToString)
                                    End If
                                Next
                            End If

                        End If


                        If dadcolResult.Count > 0 Then

                            ' Each pair recomputes the same rule-driven deduction area from the
                            ' first-precision totals, then scales it by the pair's multiplier
                            ' divided by 1000.
                            For i As Integer = 1 To dadcolResult.Count Step 2
                                oResult.formula = ""
                                oResult.result = 0


                                adwallstat = dadcolResult(i)
                                oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(WallZHTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(jiandaoTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4776) & CTDbl(hbhtjx / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4792) & CTDbl(hbmj / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl(WallHeight / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) & CTDbl(jiandaoTJ / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) & jiandaoScdr
                                oResult.result = (CLng(WallZHTJX + jiandaoTJX - hbhtjx - hbmj) * CLng(WallHeight - jiandaoTJ) - jiandaoMJ) / 1000 / 1000


                                If Not oResult.formula Is Nothing AndAlso oResult.formula.Length > 0 Then
                                    oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(5222) & oResult.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(5228) & CTDbl(adwallstat / 1000)
                                    ' For example, an area of 15 with a multiplier of 20 gives 15
                                    ' × 20 / 1000 = 0.3. Non-rectangular walls instead use
                                    ' `wallth` × multiplier / 1000.
                                    oResult.result = oResult.result * adwallstat / 1000
                                End If
                                If Not bRectangularWall Then
                                    oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(wallth) & kgbOBx7BanbFa22Hp9.ol99ukmDA(6444) & CTDbl(adwallstat / 1000)
                                    oResult.result = wallth * adwallstat / 1000
                                End If
                                GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult)
                                ' A copy is stored under the pair's key because `oResult` is
                                ' overwritten for the next pair. A key repeated within the same
                                ' list would make `Add` throw.
                                colitemqm.Add(oResult.Copy, CType(dadcolResult(i + 1), String))

                            Next


                        End If

                        ' The second list repeats the same arithmetic on `oResult_QD`, again using
                        ' the first-precision totals, and stores copies under its own keys.
                        If colItemAdd.Count > 0 Then

                            For i As Integer = 1 To colItemAdd.Count Step 2
                                oResult_QD.formula = ""
                                oResult_QD.result = 0

                                adterStat = colItemAdd(i)
                                oResult_QD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(WallZHTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(jiandaoTJX / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4776) & CTDbl(hbhtjx / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4792) & CTDbl(hbmj / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl(WallHeight / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) & CTDbl(jiandaoTJ / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) & jiandaoScdr
                                oResult_QD.result = (CLng(WallZHTJX + jiandaoTJX - hbhtjx - hbmj) * CLng(WallHeight - jiandaoTJ) - jiandaoMJ) / 1000 / 1000

                                If Not oResult_QD.formula Is Nothing AndAlso oResult_QD.formula.Length > 0 Then
                                    oResult_QD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(5222) & oResult_QD.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(5228) & CTDbl(adterStat / 1000)
                                    oResult_QD.result = oResult_QD.result * adterStat / 1000
                                End If
                                If Not bRectangularWall Then
                                    oResult_QD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(wallth) & kgbOBx7BanbFa22Hp9.ol99ukmDA(6444) & CTDbl(adterStat / 1000)
                                    oResult_QD.result = wallth * adterStat / 1000
                                End If

                                GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult_QD)
                                colValueqm.Add(oResult_QD.Copy, CType(colItemAdd(i + 1), String))

                            Next

                        End If
                    End If

                    ' The collection built from `GetItemAddValue` pairs goes into the first result
                    ' collection, and the one built from `GetQDAddValue` pairs goes into the
                    ' second.
                    colResult.Add(colValueqm, sLabel)
                    colResult_QD.Add(colitemqm, sLabel)

                ' This label multiplies the door and window opening area by `BaoWenPly` / 1000.
                ' Non-rectangular walls use `wallth` × `BaoWenPly` / 1000 instead. The multiplier
                ' lists fetched here are not read again within this branch.
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6352) '清底
                    oResult.formula = ""
                    oResult.result = 0
                    Dim colitemqm As New Collection
                    Dim colValueqm As New Collection
                    Dim adwallstat As Integer = 0
                    Dim dadcolResult As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, sLabel, kgbOBx7BanbFa22Hp9.ol99ukmDA(6432))
                    Dim adterStat As Integer = 0
                    Dim colItemAdd As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, sLabel, kgbOBx7BanbFa22Hp9.ol99ukmDA(6432))

                    '扣门窗面积体积
                    Dim qd As Double = 0
                    Dim dblMJ As Double = 0

                    Dim colDoorWind2len As Collection = Nothing
                    Dim colDoorWind2num As Collection = Nothing

                    ' The door and window IDs are recorded before either result is built, so both
                    ' results are checked against the same ID set.
                    For Each pid As Integer In tbQmCheckId.colMCD
                        If Not colItemIndex.Contains(pid) Then
                            colItemIndex.Add(pid, pid.ToString)
                        End If
                    Next

                    '计算搂空
                    oResult.formula = ""
                    oResult.result = 0
                    colDoorWind2len = New Collection
                    colDoorWind2num = New Collection
                    If Not colDoorOpen Is Nothing AndAlso colDoorOpen.Count > 0 Then

                        For K As Integer = 1 To colDoorOpen.Count Step 4

                            qd = (colDoorOpen(K) - colDoorOpen(K + 2)) / 2
                            colDoorWind2len.Add(colDoorOpen(K))
                            colDoorWind2len.Add(colDoorOpen(K + 1))
                            colDoorWind2len.Add(colDoorOpen(K + 2))
                            colDoorWind2len.Add(qd)

                        Next
                    End If
                    If Not colWindowsOpen Is Nothing AndAlso colWindowsOpen.Count > 0 Then

                        For K As Integer = 1 To colWindowsOpen.Count Step 5

                            qd = (colWindowsOpen(K) - colWindowsOpen(K + 2)) / 2
                            colDoorWind2num.Add(colWindowsOpen(K))
                            colDoorWind2num.Add(colWindowsOpen(K + 1))
                            colDoorWind2num.Add(colWindowsOpen(K + 2))
                            colDoorWind2num.Add(qd)
                            colDoorWind2num.Add(colWindowsOpen(K + 3))

                        Next
                    End If

                    Dim formula As String = ReturnDoorFormula(colDoorWind2len)
                    Dim formula2 As String = ReturnWindowFormula(colDoorWind2num)
                    If IsUserDefineRule Then

                        If Not colDoorWind2len Is Nothing Then

                            For k As Integer = 1 To colDoorWind2len.Count Step 4
                                ' The door and window terms are the same as in the opening-total
                                ' label above. For the first result, the door text here always
                                ' uses the first wrapper pair.
                                oResult.result += CInt(colDoorWind2len(k + 3)) / 1000 * CInt(colDoorWind2len(k + 1)) / 1000

                            Next

                            If formula.Length > 0 Then

                                oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6388) & formula.Substring(0, formula.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5244)
                            End If
                        End If

                        If Not colDoorWind2num Is Nothing Then

                            For k As Integer = 1 To colDoorWind2num.Count Step 5
                                oResult.result += CInt(colDoorWind2num(k + 3)) / 1000 * (CInt(colDoorWind2num(k + 1)) / 1000 - CInt(colDoorWind2num(k + 4)) / 1000)

                            Next

                            If Not formula2.Length = 0 Then

                                oResult.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6410) & formula2.Substring(0, formula2.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)

                            End If

                        End If

                        If oResult.formula.Length > 0 AndAlso oResult.formula.Substring(oResult.formula.Length - 1, 1) = kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then

                            oResult.formula = oResult.formula.Substring(0, oResult.formula.Length - 1)

                        End If

                        If Not oResult.formula Is Nothing AndAlso oResult.formula.Length > 0 Then

                            ' The opening area is scaled by thickness only when a formula was
                            ' produced. For example, 0.3 × 50 / 1000 = 0.015.
                            oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(5222) & oResult.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(5228) & CTDbl(BaoWenPly / 1000)
                            oResult.result = oResult.result * BaoWenPly / 1000

                        End If

                        If Not bRectangularWall Then

                            oResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(wallth) & kgbOBx7BanbFa22Hp9.ol99ukmDA(6444) & CTDbl(BaoWenPly / 1000)
                            oResult.result = wallth * BaoWenPly / 1000

                        End If

                    End If


                    GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult)

                    ' The second result is rebuilt from the same first-precision opening lists,
                    ' this time into fresh collections, and uses the length-dependent door
                    ' wrapper.
                    Dim colType3 As Collection = Nothing
                    Dim colValue3 As Collection = Nothing
                    oResult_QD.formula = ""
                    oResult_QD.result = 0
                    colType3 = New Collection
                    colValue3 = New Collection
                    If Not colDoorOpen Is Nothing AndAlso colDoorOpen.Count > 0 Then

                        For K As Integer = 1 To colDoorOpen.Count Step 4
                            dblMJ = (colDoorOpen(K) - colDoorOpen(K + 2)) / 2
                            colType3.Add(colDoorOpen(K))
                            colType3.Add(colDoorOpen(K + 1))
                            colType3.Add(colDoorOpen(K + 2))
                            colType3.Add(dblMJ)
                        Next


                    End If
                    If Not colWindowsOpen Is Nothing AndAlso colWindowsOpen.Count > 0 Then
                        For K As Integer = 1 To colWindowsOpen.Count Step 5
                            dblMJ = (colWindowsOpen(K) - colWindowsOpen(K + 2)) / 2

                            colValue3.Add(colWindowsOpen(K))
                            colValue3.Add(colWindowsOpen(K + 1))
                            colValue3.Add(colWindowsOpen(K + 2))
                            colValue3.Add(dblMJ)
                            colValue3.Add(colWindowsOpen(K + 3))

                        Next

                    End If

                    Dim formulate As String = ReturnDoorFormula(colType3)
                    Dim formulate2 As String = ReturnWindowFormula(colValue3)

                    ' Without a user rule, both results stay 0 with empty formulas, but they are
                    ' still checked and stored.
                    If IsUserDefineRule Then

                        If Not colType3 Is Nothing Then

                            For k As Integer = 1 To colType3.Count Step 4
                                oResult_QD.result += CInt(colType3(k + 3)) / 1000 * CInt(colType3(k + 1)) / 1000

                            Next

                            If formulate.Length > 0 Then

                                If formulate.Length > 15 Then
                                    oResult_QD.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6388) & formulate.Substring(0, formulate.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5244)
                                Else
                                    oResult_QD.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6400) & formulate.Substring(0, formulate.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                End If

                            End If

                        End If

                        If Not colValue3 Is Nothing Then

                            For k As Integer = 1 To colValue3.Count Step 5
                                oResult_QD.result += CInt(colValue3(k + 3)) / 1000 * (CInt(colValue3(k + 1)) / 1000 - CInt(colValue3(k + 4)) / 1000)

                            Next

                            If formulate2.Length > 0 Then

                                If formulate.Length > 15 Then
                                    oResult_QD.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6410) & formulate2.Substring(0, formulate2.Length - 1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)

                                Else

                                    oResult_QD.formula += kgbOBx7BanbFa22Hp9.ol99ukmDA(6422) & formulate2.Substring(0, formulate2.Length - 1)

                                End If

                            End If

                        End If

                        If oResult_QD.formula.Length > 0 AndAlso oResult_QD.formula.Substring(oResult_QD.formula.Length - 1, 1) = kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then
                            oResult_QD.formula = oResult_QD.formula.Substring(0, oResult_QD.formula.Length - 1)
                        End If

                        If Not oResult_QD.formula Is Nothing AndAlso oResult_QD.formula.Length > 0 Then

                            oResult_QD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(5222) & oResult_QD.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(5228) & CTDbl(BaoWenPly / 1000)
                            oResult_QD.result = oResult_QD.result * BaoWenPly / 1000
                        End If

                        If Not bRectangularWall Then
                            oResult_QD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(wallth) & kgbOBx7BanbFa22Hp9.ol99ukmDA(6444) & CTDbl(BaoWenPly / 1000)
                            oResult_QD.result = wallth * BaoWenPly / 1000
                        End If


                    End If

                    ' The second result gets its own check pass with the same ID collection before
                    ' both results are stored.
                    GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult_QD)

                    colResult.Add(oResult_QD, sLabel)
                    colResult_QD.Add(oResult, sLabel)

                ' Labels not handled above are stored unchanged, keeping the characteristic,
                ' remark and pfid set when they were created.
                Case Else
                    GetDedectionsCheckContent(curEle, colItemIndex, MemoryProperDataClass.CurType, sLabel, oResult)

                    colResult.Add(oResult, sLabel)
                    colResult_QD.Add(oResult, sLabel)

            End Select

        Next

        ' Both collections are handed on in a fixed order: item results for each mode first, then
        ' `GetQDResult` with both collections, then `GetEnterpriseResult` with the second
        ' collection.
        GetItemResult(colResult, BaseGraphy.Mode.ZDYDE)
        GetItemResult(colResult_QD, BaseGraphy.Mode.ZDYQD)
        GetQDResult(colResult, colResult_QD)
        GetEnterpriseResult(colResult_QD)

    End Sub

End Class
