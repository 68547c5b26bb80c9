' Computes three quantities for the current element and writes each into calcResult as a formula
' string plus a numeric result: CalcLbBrush gives a brushed area, CalcLbCheckFaceArea gives an
' area measured against given faces, and CalcLgLen gives a net length. Each method first reads
' arrRule, a list of rule keys, to choose which of the class's component collections take part; a
' key that is absent leaves its collection Nothing. Class helpers receive those collections,
' curEle and the element's geometry, and return the lengths and areas to deduct. The methods
' subtract these in millimetres and divide by 1000 per dimension to report metres. Each method
' fills calcResult before it hands its gathered items to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CPTCalc.PubModule
Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '一个墙版内可能有多个立杆、梁杆、托梁、地楞、墙梁等辅助构件

    Private Sub CalcLbBrush(thisLen As Double, arrRule As ArrayList, isCalcSingle As Boolean, mcdArea As Double, doorFormula As String,
                            bayFormula As String, holeFormula As String, windowFormula As String, ByRef calcResult As CptLib.CalcResult,
                            countItem As String)
        ' Every component selection starts as Nothing, so a category whose rule key is absent
        ' reaches the helpers below as Nothing rather than as an empty collection.
        Dim colKorQorG As Collection = Nothing
        Dim colQorKorG As Collection = Nothing
        Dim colKorGorQorM As Collection = Nothing
        Dim colGoQorM As Collection = Nothing
        Dim colWallOrubMolding As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colM As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colFloor As Collection = Nothing
        ' Length and area accumulators filled by GetIntersectModuleNotTangent in the block
        ' branches; they stay 0 on the wall branch.
        Dim allDtStdLen As Double = 0
        Dim colLB1 As Collection = Nothing
        Dim colLB2 As Collection = Nothing
        Dim colLB As Collection = Nothing
        Dim allDtMcts As Double = 0
        Dim LgDtStdLenSumNotTangent As Double = 0
        Dim colMCandHole As Collection = Nothing
        Dim colKorQ As Collection = Nothing
        Dim colGorM As Collection = Nothing
        Dim colWQM As Collection = Nothing
        Dim isMC As Boolean = False
        Dim isHole As Boolean = False
        Dim isCalcTL As Boolean = False
        Dim m_windowStr As String = String.Empty
        Dim m_DoorStr As String = String.Empty
        Dim m_HoleStr As String = String.Empty
        Dim m_bayStr As String = String.Empty
        ' Stays 0 unless a window/door or hole rule is present, so the doubled deduction in the
        ' wall result then removes nothing.
        Dim mcdAreaStr As Double = 0
        Dim mfl As PlanarFace = Nothing
        Dim widWall As Double = 0
        Dim HoleHeight As Double = 0
        Dim line1 As Curve = Nothing 'isCalcBySide=True时，纵横墙回头交成的边线一
        Dim line2 As Curve = Nothing 'isCalcBySide=True时，纵横墙回头交成的边线二

        ' Collects the items found by every helper call in this method, and is handed to
        ' GetDedectionsCheckContent at the end.
        Dim returnCollection As New Collection

        '这里需考虑计算单个构件和总体构件的区别
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' ArrayList.Contains compares with Equals, so the rule entry must exactly match the
            ' key string returned by ol99ukmDA.
            If arrRule.Contains(ol99ukmDA(7570)) Then
                colKorQorG = colKPole
            End If

            If arrRule.Contains(ol99ukmDA(7582)) Then
                colQorKorG = colQPole
            End If

            If arrRule.Contains(ol99ukmDA(14850)) Then
                colGoQorM = Me.colGPole
            End If
            ' The two calls are chained: colKorGorQorM, produced by the first call, is an input of
            ' the second, which produces colWallOrubMolding, the pole set used below.
            Me.AddTwoCollection(colKorQorG, colQorKorG, colKorGorQorM)
            Me.AddTwoCollection(colKorGorQorM, colGoQorM, colWallOrubMolding)

            If arrRule.Contains(ol99ukmDA(4660)) Then
                colTwall = Me.colTwall
            End If
            If arrRule.Contains(ol99ukmDA(4710)) Then
                colM = Me.colQwall
            End If
            Me.AddTwoCollection(colTwall, colM, colWall)

            If arrRule.Contains(ol99ukmDA(4702)) Then
                colGirder = Me.colGirder
            End If

            ' The ol99ukmDA(4690) key is checked in this condition and the next one, so on its own
            ' it turns on both isMC and isHole.
            If arrRule.Contains(ol99ukmDA(33188)) OrElse arrRule.Contains(ol99ukmDA(4690)) Then
                colKorQ = colMC
                isMC = True
            End If
            If arrRule.Contains(ol99ukmDA(15304)) OrElse arrRule.Contains(ol99ukmDA(4690)) Then
                colGorM = colHole
                isHole = True
            End If
            Me.AddTwoCollection(colKorQ, colGorM, colMCandHole)
            If arrRule.Contains(ol99ukmDA(35006)) Then
                colWQM = Me.colWQM
            End If
            ' Only the flag is set here; it later decides whether the wall branch measures the
            ' corner edges and the ladder-stool length, and it is passed on to GetLBMouldFaces.
            If arrRule.Contains(ol99ukmDA(8980)) Then
                '只有墙版上方要算桁条时，才去取桁条构件集合
                isCalcTL = True
            End If
            If arrRule.Contains(ol99ukmDA(4678)) Then
                colFloor = Me.colFloor
            End If
            ' One rule key selects all three LB collections together; colLB goes to the wall-side
            ' helper, while colLB1 and colLB2 go to the block helper.
            If arrRule.Contains(ol99ukmDA(15848)) Then
                colLB = Me.colLB
                colLB1 = Me.colLB1
                colLB2 = Me.colLB2
            End If
        End If
        Dim colOtherEdges As New Collection
        ' Fetched before the branch on element type, but only read when curEle is a Wall.
        Dim wallCol As Collection = GetWallSideObj(curEle, False)
        Dim moduleCol As New Collection
        Dim RetainWallObj1 As GraphicsBlock = Nothing
        Dim RetainWallObj2 As GraphicsBlock = Nothing
        Dim floorLine1 As GraphicsBlock = Nothing
        Dim floorLine2 As GraphicsBlock = Nothing

        ' The caller's formula fragments are copied only when openings are counted; otherwise they
        ' stay empty strings and add nothing to the formula text.
        If isMC OrElse isHole Then
            m_windowStr = windowFormula
            m_DoorStr = doorFormula
            m_HoleStr = holeFormula
            m_bayStr = bayFormula
            mcdAreaStr = mcdArea
        End If

        Dim intHoleArea As Double '相交的洞口面积总和
        Dim WindowArea As Double '//窗口总面积

        ' Non-wall elements need a cutting face and an outline before the block branch below can
        ' use HoleHeight, line1 and line2.
        If Not TypeOf curEle Is Wall Then
            mfl = CalcGeometry3D.GetCuttingFace(curEle)
            Dim gBox As CurveArray = Nothing
            ' A family instance placed along a curve takes its outline from the family geometry
            ' rather than from the cutting face.
            If TypeOf curEle Is FamilyInstance AndAlso TypeOf curEle.Location Is LocationCurve Then
                '构件包络线
                Dim lL As Double = 0
                Dim pkLTbGeome As CurveArray

                pkLTbGeome = CalcTransform.GetInstanceGeometryByFamily(PubModule.m_doc, curEle,
        ol99ukmDA(34968), True, lL)

                '根据型钢构件和原墙的关系调整型钢位置，仅支持一类，型钢一个短边在墙上
                Dim re As IntersectionResult = If(mfl Is Nothing, Nothing, mfl.Project(pkLTbGeome(0).GetEndPoint(0)))
                Dim vTmp As XYZ
                If Not re Is Nothing Then
                    vTmp = re.XYZPoint - pkLTbGeome(0).GetEndPoint(0)
                    gBox = New CurveArray()
                    For Each crvTmpTemp As Curve In pkLTbGeome
                        Dim newCurve As Curve = crvTmpTemp.CreateTransformed(Transform.CreateTranslation(vTmp))
                        gBox.Append(newCurve)
                    Next
                Else
                    gBox = pkLTbGeome
                End If
            ElseIf Not (mfl Is Nothing) Then
                ' Elements not placed along a curve use the edges of the cutting face itself as
                ' the outline.
                gBox = CalcGeometry3D.GetFaceEdgesToCurveArray(mfl)
            End If

            If Not (gBox Is Nothing) Then
                ' GetTempleteBrushLength is given widWall, HoleHeight, line1 and line2.
                ' HoleHeight, line1 and line2 are then read by the block formula whenever mfl was
                ' found.
                GetTempleteBrushLength(PubModule.m_doc, curEle, Nothing, Nothing, gBox, widWall, HoleHeight, line1, line2)
            End If
        End If

        Dim bayArea As Double '//垛口总面积
        Dim DoorArea As Double '//门口总面积
        Dim HoleArea As Double '//洞口总面积
        Dim sngDtLen As Double '单个梯凳长度

        ' A wall is measured side by side; any other element goes through its solid geometry.
        If TypeOf curEle Is Wall Then
            '计算侧面洞口面积
            '计算正面侧面的块
            If Not wallCol Is Nothing AndAlso wallCol.Count = 2 Then
                RetainWallObj1 = CType(wallCol(1), GraphicsBlock)
                ' A polyline side is swapped for the block returned by GetIntOutWallObj1 before
                ' areas are taken from it.
                If TypeOf RetainWallObj1 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    RetainWallObj1 = Me.GetIntOutWallObj1(curEle, RetainWallObj1)
                End If
                ' Each side call receives the same bayArea, DoorArea, intHoleArea, WindowArea and
                ' HoleArea variables and the same returnCollection, so the formula reports
                ' whatever these hold after the last call.
                Me.GetWQMAreaBoardAreaByEntity(curEle, RetainWallObj1, 1, colWallOrubMolding, colWall, colWQM, colFloor, colLB,
                                           Nothing, bayArea, DoorArea, intHoleArea, WindowArea, HoleArea, returnCollection, New Collection)
            End If
            '可能没有侧面
            If Not wallCol Is Nothing AndAlso wallCol.Count = 2 Then
                RetainWallObj2 = CType(wallCol(2), GraphicsBlock)
                If TypeOf RetainWallObj2 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    RetainWallObj2 = Me.GetIntOutWallObj1(curEle, RetainWallObj2)
                End If
                Me.GetWQMAreaBoardAreaByEntity(curEle, RetainWallObj2, 1, colWallOrubMolding, colWall, colWQM, colFloor, colLB,
                          Nothing, bayArea, DoorArea, intHoleArea, WindowArea, HoleArea, returnCollection, New Collection)
            End If

            Dim crvArr As Collection
            '计算角墙线条
            crvArr = Me.GetNotParallelEdges(curEle, False)
            '计算附加材料
            If isCalcTL AndAlso Not crvArr Is Nothing AndAlso crvArr.Count = 2 Then
                floorLine1 = CType(crvArr.Item(1), GraphicsBlock)

                If TypeOf floorLine1 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    floorLine1 = Me.GetIntOutWallObj1(curEle, floorLine1)
                End If
                Me.GetWQMAreaBoardAreaByEntity(curEle, floorLine1, 1, colWallOrubMolding, colWall, colWQM, colFloor, colLB,
                                               Nothing, bayArea, DoorArea, intHoleArea, WindowArea, HoleArea, returnCollection, New Collection)

            End If

            If isCalcTL AndAlso Not crvArr Is Nothing AndAlso crvArr.Count = 2 Then
                floorLine2 = CType(crvArr.Item(2), GraphicsBlock)

                If TypeOf floorLine2 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    floorLine2 = Me.GetIntOutWallObj1(curEle, floorLine2)
                End If
                Me.GetWQMAreaBoardAreaByEntity(curEle, floorLine2, 1, colWallOrubMolding, colWall, colWQM, colFloor, colLB,
                                               Nothing, bayArea, DoorArea, intHoleArea, WindowArea, HoleArea, returnCollection, New Collection)

            End If

            If isCalcTL Then
                ' The ladder-stool length is taken from the selected walls and poles; half of it
                ' is later subtracted from the wall length.
                sngDtLen = Me.CalcDTLen(colWall, colWallOrubMolding, Nothing, Nothing, Nothing, Nothing, returnCollection)
            End If
            '如果是作脚手时，考虑托梁的高度，如果铺板在梯凳上方，铺板高度需扣除托梁或桁条的高度
            If Not isCalcTL Then
                ' Without that rule nothing is deducted from the length.
                sngDtLen = 0
            End If

            Dim m_windowRe As String = ""
            Dim colCalculate As New Collection
            '墙版顶面有桁条，铺脚手时，才需要考虑脚手板伸入墙内的长度
            Dim DtPlyLenAndMcdBoard As Double = Me.GetWallOverGirderBoardPlyByEntity(curEle, False, False, 1, False, colGirder, Nothing, Nothing, colCalculate, returnCollection, m_windowRe)
            ' Lengths are divided by 1000 and areas by 1000 twice, so the formula shows metres and
            ' square metres; the stool term shows half the stool length, matching the result.
            calcResult.formula = ol99ukmDA(16090) & CTDbl((thisLen) / 1000) & ol99ukmDA(9008) & CTDbl(sngDtLen / 1000 / 2) &
                            ol99ukmDA(5840) & CTDbl(Me.height / 1000) & m_windowRe & m_windowStr & m_DoorStr & m_HoleStr & m_bayStr & ol99ukmDA(34866) & CTDbl(bayArea / 1000 / 1000) &
                            ol99ukmDA(7742) & CTDbl(DoorArea / 1000 / 1000) & ol99ukmDA(15906) & CTDbl(HoleArea / 1000 / 1000) & ol99ukmDA(7860) & CTDbl(WindowArea / 1000 / 1000) &
                            ol99ukmDA(34884) & CTDbl(intHoleArea / 1000 / 1000)
            ' The face area is counted for two sides, so mcdAreaStr is doubled. Example: thisLen
            ' 6000, sngDtLen 400, height 3000 and ply 200 give 5.8 × 2.8 × 2 = 32.48; an mcdArea
            ' of 1,000,000 mm² then removes 2, leaving 30.48 before the bay, door, window and
            ' intersecting-hole areas are subtracted once each.
            calcResult.result = (thisLen - sngDtLen / 2) / 1000 * (Me.height - DtPlyLenAndMcdBoard) / 1000 * 2 - mcdAreaStr / 1000 / 1000 * 2 -
                        bayArea / 1000 / 1000 - DoorArea / 1000 / 1000 - WindowArea / 1000 / 1000 - intHoleArea / 1000 / 1000
            ' On the wall branch the side faces of the wall are checked here, and curEle is
            ' checked again after the branch.
            Dim wallFaceCol As Collection = CalcGeometry3D.GetWallSideFaces(curEle)

            Me.GetDedectionsCheckContent(wallFaceCol, returnCollection, CurType, countItem, calcResult)
        Else
            '计算块、模数构件，块只能是一面，算出来的工作面长一定不一样
            If Not mfl Is Nothing Then
                ' The fine-detail solids are merged first; when no union is produced, the single
                ' medium-detail solid is used instead.
                Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                If unionSolid Is Nothing Then
                    unionSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
                End If
                Dim faceArea As Double = 0
                Dim uMoldingCol As Collection
                Dim outerMouldFaces As Collection = Nothing
                Dim checkUnionArea As Double = 0

                ' Fills faceArea and checkUnionArea; this branch uses only checkUnionArea and
                ' takes its main area from the outline instead.
                uMoldingCol = Me.GetLBMouldFaces(curEle, unionSolid, faceArea, checkUnionArea, outerMouldFaces, Nothing, Nothing, False, isCalcTL, False, False)
                Dim slabArea As Double = 0
                Dim floorArea As Double = 0

                ' Fills slabArea, floorArea and the three stool and module totals, plus
                ' intHoleArea, from components that intersect the solid without merely touching
                ' it.
                Me.GetIntersectModuleNotTangent(unionSolid, uMoldingCol, colWallOrubMolding, colWall, colGirder, colFloor, colLB1,
                                                    colLB2, colWQM, slabArea, floorArea, LgDtStdLenSumNotTangent,
                                                    allDtStdLen, allDtMcts, intHoleArea, returnCollection, countItem)
                calcResult.formula = ol99ukmDA(5798) & CTDbl(thisLen / 1000) & ol99ukmDA(35018) & CTDbl((HoleHeight - line1.Length * 304.8 - line2.Length * 304.8) / 1000) &
                                     ol99ukmDA(9008) & CTDbl(checkUnionArea / 1000 / 1000) &
                                     ol99ukmDA(7742) & CTDbl(slabArea / 1000 / 1000) & ol99ukmDA(9662) & CTDbl(floorArea / 1000 / 1000) &
                                     ol99ukmDA(7834) & CTDbl(LgDtStdLenSumNotTangent / 1000 / 1000) & ol99ukmDA(7860) & CTDbl(allDtStdLen / 1000 / 1000) &
                                     ol99ukmDA(15906) & CTDbl(allDtMcts / 1000 / 1000) & ol99ukmDA(34884) & CTDbl(intHoleArea / 1000 / 1000)
                ' The length × height term converts the two edge lengths from Revit feet to
                ' millimetres with 304.8. Example: thisLen 4000, HoleHeight 3000 and edges of 0.5
                ' ft each give 4 × (3000 − 304.8) / 1000 = 10.7808 m², to which the net checked
                ' area in m² is added.
                calcResult.result = thisLen / 1000 * (HoleHeight - line1.Length * 304.8 - line2.Length * 304.8) / 1000 +
                        (checkUnionArea - slabArea - floorArea - LgDtStdLenSumNotTangent - allDtStdLen - allDtMcts - intHoleArea) / 1000 / 1000

            Else
                ' With no cutting face the area comes wholly from the mould faces of the solid.
                Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                If unionSolid Is Nothing Then
                    unionSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
                End If

                Dim faceArea As Double = 0
                Dim uMoldingCol As Collection
                Dim outerMouldFaces As Collection = Nothing
                Dim checkUnionArea As Double = 0

                uMoldingCol = Me.GetLBMouldFaces(curEle, unionSolid, faceArea, checkUnionArea, outerMouldFaces, Nothing, Nothing, False, isCalcTL, False, False)
                Dim slabArea As Double = 0
                Dim floorArea As Double = 0
                Me.GetIntersectModuleNotTangent(unionSolid, uMoldingCol, colWallOrubMolding, colWall, colGirder, colFloor, colLB1,
                                                    colLB2, colWQM, slabArea, floorArea, LgDtStdLenSumNotTangent,
                                                    allDtStdLen, allDtMcts, intHoleArea, returnCollection, countItem)
                calcResult.formula = ol99ukmDA(4952) & CTDbl(faceArea / 1000 / 1000) & ol99ukmDA(9008) & CTDbl(checkUnionArea / 1000 / 1000) &
                                     ol99ukmDA(7742) & CTDbl(slabArea / 1000 / 1000) & ol99ukmDA(9662) & CTDbl(floorArea / 1000 / 1000) &
                                     ol99ukmDA(7834) & CTDbl(LgDtStdLenSumNotTangent / 1000 / 1000) & ol99ukmDA(7860) & CTDbl(allDtStdLen / 1000 / 1000) &
                                     ol99ukmDA(15906) & CTDbl(allDtMcts / 1000 / 1000) & ol99ukmDA(34884) & CTDbl(intHoleArea / 1000 / 1000)
                ' Example: faceArea 12,000,000 and checkUnionArea 1,000,000 with 500,000 of total
                ' deductions give (13,000,000 − 500,000) / 1,000,000 = 12.5 m².
                calcResult.result = (faceArea + checkUnionArea - slabArea - floorArea - LgDtStdLenSumNotTangent -
                        allDtStdLen - allDtMcts - intHoleArea) / 1000 / 1000
                ' In this branch the mould faces are checked before the common check on curEle
                ' below.
                Me.GetDedectionsCheckContent(uMoldingCol, returnCollection, CurType, countItem, calcResult)

            End If
        End If
        ' Runs for every branch, after calcResult has been filled, with the element itself and
        ' everything gathered into returnCollection.
        Me.GetDedectionsCheckContent(curEle, returnCollection, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Unlike CalcLbBrush, the area comes from the caller and is used as is; only deductions are
    ''' computed here.
    ''' </summary>
    Private Sub CalcLbCheckFaceArea(unionSolid As Solid, area As Double, colFace As Collection, arrRule As ArrayList,
                                    ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim slabArea As Double = 0
        Dim floorArea As Double = 0
        Dim HoleArea As Double = 0
        ' The text returned by GetArea(colFace) only feeds the formula; the numeric result uses
        ' the area parameter, so both should describe the same faces.
        Dim strArea = GetArea(colFace)
        Dim colKorQorG As Collection = Nothing
        Dim colQorKorG As Collection = Nothing
        Dim colKorGorQorM As Collection = Nothing
        Dim colGoQorM As Collection = Nothing
        Dim colWallOrubMolding As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colM As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colGirderQLFL As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim colQLandColFL As Collection = Nothing
        Dim colFloor As Collection = Nothing
        Dim allDtStdLen As Double = 0
        Dim colLB1 As Collection = Nothing
        Dim colLB2 As Collection = Nothing
        Dim allDtMcts As Double = 0
        Dim LgDtStdLenSumNotTangent As Double = 0
        Dim colMCandHole As Collection = Nothing
        Dim colKorQ As Collection = Nothing
        Dim colGorM As Collection = Nothing
        ' Takes the place of returnCollection here: it gathers the intersecting items and is
        ' passed to the final check.
        Dim allModuleArea_Func As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ol99ukmDA(7570)) Then
                colKorQorG = colKPole
            End If

            If arrRule.Contains(ol99ukmDA(7582)) Then
                colQorKorG = colQPole
            End If

            If arrRule.Contains(ol99ukmDA(14850)) Then
                colGoQorM = Me.colGPole
            End If

            Me.AddTwoCollection(colKorQorG, colQorKorG, colKorGorQorM)

            Me.AddTwoCollection(colKorGorQorM, colGoQorM, colWallOrubMolding)

            If arrRule.Contains(ol99ukmDA(4660)) Then
                colTwall = Me.colTwall
            End If

            If arrRule.Contains(ol99ukmDA(4710)) Then
                colM = Me.colQwall
            End If

            Me.AddTwoCollection(colTwall, colM, colWall)

            If arrRule.Contains(ol99ukmDA(4702)) Then
                colGirder = Me.colGirder
            End If

            If arrRule.Contains(ol99ukmDA(29280)) Then
                colQL = Me.colQL
            End If

            If arrRule.Contains(ol99ukmDA(15868)) Then
                colFL = Me.colFL
            End If

            ' The QL and FL selections are merged first; that merged set is passed to
            ' GetIntersectModuleNotTangent in the same argument position that CalcLbBrush fills
            ' with colWQM.
            Me.AddTwoCollection(colQL, colFL, colQLandColFL)
            Me.AddTwoCollection(colGirder, colQLandColFL, colGirderQLFL)
            If arrRule.Contains(ol99ukmDA(33188)) OrElse arrRule.Contains(ol99ukmDA(4690)) Then
                colKorQ = colMC
            End If

            If arrRule.Contains(ol99ukmDA(15304)) OrElse arrRule.Contains(ol99ukmDA(4690)) Then
                colGorM = colHole
            End If

            Me.AddTwoCollection(colKorQ, colGorM, colMCandHole)

            If arrRule.Contains(ol99ukmDA(4678)) Then
                colFloor = Me.colFloor
            End If

            If arrRule.Contains(ol99ukmDA(15848)) Then
                colLB1 = Me.colLB1
                colLB2 = Me.colLB2
            End If
        End If

        ' colFace is passed as the faces to test, so deductions are found only against the
        ' caller's faces, not against faces gathered here.
        Me.GetIntersectModuleNotTangent(unionSolid, colFace, colWallOrubMolding, colWall, colGirder, colFloor, colLB1,
                                        colLB2, colQLandColFL, slabArea, floorArea, LgDtStdLenSumNotTangent,
                                        allDtStdLen, allDtMcts, HoleArea, allModuleArea_Func, countItem)
        calcResult.formula = ol99ukmDA(15584) & strArea & ol99ukmDA(26594) & CTDbl(slabArea / 1000 / 1000) &
                             ol99ukmDA(9662) & CTDbl(floorArea / 1000 / 1000) & ol99ukmDA(7834) &
                             CTDbl(LgDtStdLenSumNotTangent / 1000 / 1000) & ol99ukmDA(7860) & CTDbl(allDtStdLen / 1000 / 1000) &
                             ol99ukmDA(15906) & CTDbl(allDtMcts / 1000 / 1000) & ol99ukmDA(30970) & CTDbl(HoleArea / 1000 / 1000)
        ' Example: area 20,000,000 with slabArea 2,000,000 and HoleArea 1,000,000 and no other
        ' deductions gives 17 m².
        calcResult.result = (area - slabArea - floorArea - LgDtStdLenSumNotTangent - allDtStdLen - allDtMcts - HoleArea) / 1000 / 1000
        Me.GetDedectionsCheckContent(colFace, allModuleArea_Func, CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' The net length is thisLen minus the lengths taken up by the selected poles and walls.
    ''' </summary>
    Private Sub CalcLgLen(thisLen As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim colKorQorG As Collection = Nothing
        Dim colQorKorG As Collection = Nothing
        Dim colKorGorQorM As Collection = Nothing
        Dim colGoQorM As Collection = Nothing
        Dim colWallOrubMolding As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colM As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim lgLen As Double
        Dim wallLen As Double

        Dim returnCollection As New Collection

        ' Only the pole and wall rules matter here; other rule keys in the list are ignored.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ol99ukmDA(7570)) Then
                colKorQorG = colKPole
            End If

            If arrRule.Contains(ol99ukmDA(7582)) Then
                colQorKorG = colQPole
            End If

            If arrRule.Contains(ol99ukmDA(14850)) Then
                colGoQorM = Me.colGPole
            End If
            Me.AddTwoCollection(colKorQorG, colQorKorG, colKorGorQorM)
            Me.AddTwoCollection(colKorGorQorM, colGoQorM, colWallOrubMolding)

            If arrRule.Contains(ol99ukmDA(4660)) Then
                colTwall = Me.colTwall
            End If
            If arrRule.Contains(ol99ukmDA(4710)) Then
                colM = Me.colQwall
            End If
            Me.AddTwoCollection(colTwall, colM, colWall)

        End If
        '计算立柱的长
        Dim arrMoulding() As GraphicsBlock
        ' arrMoulding starts unassigned and goes through CalcLGPoleLen before CalcLGWallLen reads
        ' it, so the two calls must keep this order.
        lgLen = CalcLGPoleLen(colWallOrubMolding, False, arrMoulding, returnCollection)
        '计算墙的长
        wallLen = CalcLGWallLen(colWall, arrMoulding, returnCollection)
        calcResult.formula = ol99ukmDA(5798) & CTDbl(thisLen / 1000) & ol99ukmDA(35036) & CTDbl(wallLen / 1000) & ol99ukmDA(35056) & CTDbl(lgLen / 1000)
        ' Example: thisLen 8000, wallLen 2400 and lgLen 600 give (8000 − 2400 − 600) / 1000 = 5.0
        ' m.
        calcResult.result = (thisLen - wallLen - lgLen) / 1000

        ' The element and every item gathered by the two length helpers are checked after the
        ' result is set.
        Me.GetDedectionsCheckContent(curEle, returnCollection, CurType, countItem, calcResult)
    End Sub


End Class
