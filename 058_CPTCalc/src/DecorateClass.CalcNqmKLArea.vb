' Computes the area of an inner wall face or elevation for the element in curEle, and writes a
' readable formula and its numeric value into a CptLib.CalcResult. GetNQMParam first collects
' per-record data into one flat collection, which this method then totals. The deduction rules in
' arrRule decide which totals and which member collections (colGirder, colMCD, colStair and
' others) reach the sub-area helpers. One of three formulas is then chosen, strip areas are added
' when rule T01_010 is present, and a collection of ids is passed to GetDedectionsCheckContent.
' The method reads members of DecorateClass such as m_doc, curEle and CurGraphy, so these must be
' set before it is called.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Mechanical
Imports CPTCalc.DictionaryClass
Imports ElevationLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' polygonNQMArea is read only when isRect is False, and isQDorDE is only forwarded to
    ''' GetNQMParam. calcResult is ByRef: both its formula and result are overwritten, and the
    ''' T01_010 strips may then add to result.
    ''' </summary>
    Private Sub CalcNqmKLArea(ByVal decSolid As Solid, ByVal face As Face, ByVal wlist As List(Of Wall) _
                              , ByVal polygonNQMArea As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList _
                              , ByVal DedMcmPRECISION As Double, ByVal colCrossQQ As Collection, ByVal colCrossTJX As Collection, ByVal stairArea As Double _
                              , ByVal baywindowsArea As Double, ByVal baywindowsFormula As String, ByRef calcResult As CptLib.CalcResult _
                              , ByVal countItem As String, ByVal isQDorDE As Boolean)
        '计算内墙面或者立面的面积
        Dim popeLTScale As Double = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), SZWALLSPM(), m_doc)
        ' The scale read from the wall type on the line above is passed with the precision to
        ' GetDecExtendObj; the returned block's CalcLen later becomes totalLen.
        Dim decoreateBlk As CadLib.GraphicsBlock = Me.GetDecExtendObj(curEle, popeLTScale, DedMcmPRECISION, wlist, colWallLB, colLineDecorate)
        Dim totalLen As Integer = 0
        Dim poleSideLen As Double = 0.0
        Dim boardheight As Double = 0.0
        Dim dedgirderBoardHeightSum, addsideArea As Double
        Dim dedTJXSum As Double = 0.0
        Dim dedWindowsArea, dedBoardHeight, wallHeight As Double
        Dim boaradAddObj1 As Collection = Nothing
        Dim colLTDed As New Collection
        Dim boaradAddObj As Collection = Nothing
        Dim dedTJXArea As Double
        Dim aheadSUMHigh As Integer = 0
        Dim avgBtmPly As Double = 0.0
        Dim dedLTArea As Double = 0.0
        Dim dedBoardCode As String = ""
        Dim dedBoardUp As String = ""
        Dim dedBoardDown As Double = 0
        Dim dedboardAddName As String = ""
        Dim dedboardAddHeight As Double = 0
        Dim dedMCDArray As New Collection
        Dim isComputeDedboardAreaSameObj As Boolean = False
        Dim boardAddCode As String = ""
        '获取墙的高度
        wallHeight = GetWallHeight(m_doc, curEle)
        ' The same qm3DCheckIdObj is handed to GetNQMParam and CalcColumeSideLen1; the rule checks
        ' below read its id lists colPoleSide, colBoard, colMCD, colgirder, colQQ, colLT and
        ' colTJX.
        Dim qm3DCheckIdObj As New QM3DCheckIdClass
        Dim dedQQType As New Dictionary(Of Integer, Double)
        Dim boaradAddObj2 As New Collection
        ' Afterwards dedMCDArray is read as consecutive 17-item records, boaradAddObj2 as 4-item
        ' records, and dedQQType as a map from element id to an amount subtracted from strip
        ' widths under T01_010.
        Me.GetNQMParam(wlist, decoreateBlk, dedMCDArray, boardheight, dedBoardCode, dedBoardUp, dedBoardDown, boardAddCode, dedboardAddName, dedboardAddHeight _
                               , boaradAddObj2, isComputeDedboardAreaSameObj, dedQQType, qm3DCheckIdObj, isQDorDE)
        ' The side length returned here is the starting value; the loop below adds item 2 of each
        ' record to it.
        poleSideLen = Me.CalcColumeSideLen1(curEle, decoreateBlk, popeLTScale, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, qm3DCheckIdObj)
        dedWindowsArea = 0.0
        dedgirderBoardHeightSum = 0.0
        addsideArea = 0.0
        aheadSUMHigh = 0
        dedTJXArea = 0.0
        colLTDed = New Collection
        boaradAddObj1 = New Collection
        boaradAddObj = New Collection
        dedLTArea = 0.0
        Dim aheadSUMWidth As Double
        ' Walks 17-item records, 1-based: offset 0 length, 1 pole side length, 2 wall height, 3
        ' board height, 4 window area, 5 girder board height, 6 LT collection, 7 and 8 sums, 9
        ' bottom value, 10 girder collection, 11 stair collection, 12 TJX area, 13 LT area, 14 QQ
        ' collection, 15 TJX collection, 16 side area. The item count must be a multiple of 17.
        For i As Integer = 1 To dedMCDArray.Count Step 17
            totalLen += CInt(dedMCDArray.Item(i))
            poleSideLen += CDbl(dedMCDArray.Item(i + 1))
            ' Height items are assigned, not summed, so the last record's value wins. CInt rounds
            ' to the nearest whole number, sending halves to the even one (2.5 becomes 2).
            wallHeight = CInt(dedMCDArray.Item(i + 2))
            dedBoardHeight = CInt(dedMCDArray.Item(i + 3))
            dedWindowsArea += CInt(dedMCDArray.Item(i + 4))
            dedgirderBoardHeightSum += CInt(dedMCDArray.Item(i + 5))
            addsideArea += CInt(dedMCDArray.Item(i + 16))
            ' The nested collections at offsets 6, 10 and 11 are flattened into colLTDed,
            ' boaradAddObj and boaradAddObj1. The T01_010 branch reads the last two as 7- and
            ' 6-item records.
            Dim ltDedColl As Collection = dedMCDArray.Item(i + 6)
            If Not ltDedColl Is Nothing Then
                For jt As Integer = 1 To ltDedColl.Count
                    colLTDed.Add(ltDedColl.Item(jt), , , )
                Next jt
            End If
            aheadSUMHigh += CInt(dedMCDArray.Item(i + 7))
            aheadSUMWidth = CInt(dedMCDArray.Item(i + 8))
            avgBtmPly = CInt(dedMCDArray.Item(i + 9))
            Dim girderDedArray As Collection = dedMCDArray.Item(i + 10)
            If Not girderDedArray Is Nothing Then
                For j As Integer = 1 To girderDedArray.Count
                    boaradAddObj.Add(girderDedArray.Item(j), , , )
                Next j
            End If
            Dim stairColl As Collection = dedMCDArray.Item(i + 11)
            If Not stairColl Is Nothing Then
                For ll As Integer = 1 To stairColl.Count
                    boaradAddObj1.Add(stairColl.Item(ll), , , )
                Next ll
            End If
            dedTJXArea += CDbl(dedMCDArray.Item(i + 12))
            dedLTArea += CDbl(dedMCDArray.Item(i + 13))
        Next i
        ' The loop's length sum is replaced by the block's own length, so totalLen in the formulas
        ' comes from GetDecExtendObj.
        totalLen = decoreateBlk.CalcLen
        Dim dedPoleLen As Double = 0.0
        Dim isDedPole As Boolean = False
        Dim dedboardarea As Double = 0.0
        Dim dedQQAnOtherArea As Double = 0.0
        Dim dedboardCodeAnOther As String = String.Empty
        Dim isDedMCD As Boolean = False
        Dim isDedGirder As Boolean = False
        Dim isDedQQ As Boolean = False
        Dim isDedTJX As Boolean = False
        Dim dedGirderEndAnArea As Double = 0
        Dim dedGirderEndCodeAndName As String = String.Empty
        Dim isDedGirderBoardArea As Boolean = False
        Dim floorColl As Collection = Nothing
        Dim mcdColl As Collection = Nothing
        Dim girderColl As Collection = Nothing
        Dim qqColl As Collection = Nothing
        Dim tjxColl As Collection = Nothing
        Dim crossLTColl As Collection = Nothing
        Dim isDedLT As Boolean = False
        '获取所有扣减门窗的坐标点、直径
        Dim colMCDCountAndCoor As New Collection
        ' With no rules and isRect True, every deduction total stays zero, so the last branch
        ' reduces to totalLen × wallHeight less polyCrossTJXArea from GetDECSubArea.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(Deduction_Rules.T01_007) Then
                '扣柱面
                dedPoleLen = poleSideLen
                isDedPole = True
                For Each polykey As Integer In qm3DCheckIdObj.colPoleSide
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
            End If
            ' Under T01_004 or T01_005, the last record's board height is what the last formula
            ' takes off wallHeight, and colFloor is given to GetDECSubArea.
            If arrRule.Contains(Deduction_Rules.T01_004) OrElse arrRule.Contains(Deduction_Rules.T01_005) Then
                dedboardarea = dedBoardHeight
                For Each polykey As Integer In qm3DCheckIdObj.colBoard
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
                floorColl = Me.colFloor
            End If
            If arrRule.Contains(Deduction_Rules.T01_002) Then
                ' Under T01_002 the record window total and the caller's bay-window area are
                ' subtracted together, and the bay-window formula text is appended to the board
                ' code text.
                dedQQAnOtherArea = dedWindowsArea + baywindowsArea
                dedboardCodeAnOther = dedBoardCode + baywindowsFormula
                isDedMCD = True
                For Each polykey As Integer In qm3DCheckIdObj.colMCD
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
                mcdColl = colMCD
            End If
            ' isDedGirder set here is what later triggers GetNQMDedGirderEndArea.
            If arrRule.Contains(Deduction_Rules.T01_006) OrElse arrRule.Contains(Deduction_Rules.T01_017) Then
                isDedGirder = True
                For Each polykey As Integer In qm3DCheckIdObj.colgirder
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
                girderColl = colGirder
            End If
            If arrRule.Contains(Deduction_Rules.T01_001) Then
                qqColl = colCrossQQ
                isDedQQ = True
                For Each polykey As Integer In qm3DCheckIdObj.colQQ
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
            End If
            ' colStair given here is used both for the stair areas in the QQ/TJX pass and by
            ' GetDECSubArea.
            If arrRule.Contains(Deduction_Rules.T01_008) Then
                For Each polykey As Integer In qm3DCheckIdObj.colLT
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
                crossLTColl = colStair
            End If
            If arrRule.Contains(Deduction_Rules.T01_003) Then
                tjxColl = colCrossTJX
                isDedTJX = True
                For Each polykey As Integer In qm3DCheckIdObj.colTJX
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
            End If
            ' Under T01_009 the summed TJX area from offset 12 is added to, not subtracted from,
            ' the rectangular results.
            If arrRule.Contains(Deduction_Rules.T01_009) Then
                dedGirderEndAnArea = dedTJXArea
                dedGirderEndCodeAndName = boardAddCode
                For Each polykey As Integer In qm3DCheckIdObj.colgirder
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
            End If
            ' T01_016 switches the height deduction to avgBtmPly and, without T01_006 or T01_017,
            ' selects the middle formula.
            If arrRule.Contains(Deduction_Rules.T01_016) Then
                isDedGirderBoardArea = True
                For Each polykey As Integer In qm3DCheckIdObj.colgirder
                    If Not colMCDCountAndCoor.Contains(polykey) Then
                        colMCDCountAndCoor.Add(polykey, polykey.ToString, , )
                    End If
                Next polykey
                girderColl = colGirder
            End If
            If arrRule.Contains(Deduction_Rules.T01_010) Then
                isDedLT = True
            End If
        End If
        ' This discards the offset-13 sum. Only what GetNQMDedGirderEndArea leaves in dedLTArea
        ' reaches the last formula, and it stays zero when isDedGirder is False.
        dedLTArea = 0.0
        If isDedGirder Then
            Me.GetNQMDedGirderEndArea(curEle, wlist, CurGraphy, 0.0, colPole, colFloor, isDedGirder, 0.0, isDedGirderBoardArea, colGirder, False, False, 0.0, dedLTArea, colMCDCountAndCoor)
        End If
        avgBtmPly = 0.0
        Dim girderBoardHeight As Double = 0.0
        isComputeDedboardAreaSameObj = False
        ' avgBtmPly and girderBoardHeight are recomputed only under T01_016, from the first wall
        ' in wlist, or from Nothing when the list is empty.
        If isDedGirderBoardArea Then
            Dim girderWall As Element = Nothing
            If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
                girderWall = wlist(0)
            End If
            avgBtmPly = GetDecorateAverGirderBoardPly(girderWall, CurGraphy, colGirder, isDedGirderBoardArea, False _
                                                      , colFloor, Nothing, Nothing, lineDecoUpHeight, lineDecoDownHeight, colMCDCountAndCoor _
                                                      , isComputeDedboardAreaSameObj, girderBoardHeight)
        End If
        dedgirderBoardHeightSum = 0.0
        dedTJXSum = 0.0
        ' Second pass over the same records, run only under T01_001 or T01_003. In each QQ or TJX
        ' collection, item 1 is a length, item 3 an MCD length subtracted only under T01_002, and
        ' item 4 a scale. For example, length 2000, pole side 300, scale 0.5 and MCD 200 give
        ' (2000+300)×0.5−200 = 950. The height variables are Integer, so this is rounded.
        If isDedQQ OrElse isDedTJX Then
            Dim qqDedColl As Collection = Nothing
            Dim tjxDedColl As Collection = Nothing
            Dim dedQQHeight As Integer
            Dim dedTJXHeight As Integer
            Dim dedQQScale As Double
            Dim dedTJXScale As Double
            Dim dedQQStairArea As Double
            Dim dedTJXStairArea As Double
            Dim qqSingleLength, qqPoleLen, qqMCDLen As Double
            Dim tjxSingleLength, tjxPoleLen, tjxMCDLen As Double
            For i As Integer = 1 To dedMCDArray.Count Step 17
                dedQQHeight = 0
                dedTJXHeight = 0
                dedQQScale = 0
                dedTJXScale = 0
                If isDedQQ Then
                    qqDedColl = dedMCDArray.Item(i + 14)
                    If Not qqDedColl Is Nothing AndAlso Not qqDedColl.Count = 0 Then
                        qqSingleLength = qqDedColl(1)
                        qqPoleLen = 0
                        qqMCDLen = 0
                        dedQQScale = qqDedColl(4)
                        If isDedPole Then
                            qqPoleLen = dedPoleLen
                        End If
                        If isDedMCD Then
                            qqMCDLen = qqDedColl(3)
                        End If
                        dedQQHeight += (qqSingleLength + qqPoleLen) * dedQQScale - qqMCDLen
                    End If
                End If
                If isDedTJX Then
                    tjxDedColl = dedMCDArray.Item(i + 15)
                    If Not tjxDedColl Is Nothing AndAlso Not tjxDedColl.Count = 0 Then
                        tjxSingleLength = tjxDedColl(1)
                        tjxPoleLen = 0
                        tjxMCDLen = 0
                        dedTJXScale = tjxDedColl(4)
                        If isDedPole Then
                            tjxPoleLen = dedPoleLen
                        End If
                        If isDedMCD Then
                            tjxMCDLen = tjxDedColl(3)
                        End If
                        dedTJXHeight += (tjxSingleLength + tjxPoleLen) * dedTJXScale - tjxMCDLen
                    End If
                End If
                ' Stair areas are fetched for both scales, even when a scale is zero. The TJX
                ' height loses its own stair area. The QQ height loses its stair area and the TJX
                ' height, and only a positive remainder is added; e.g. QQ 950, stair 100 and TJX
                ' 300 add 550.
                dedQQStairArea = GetTJQOrQQDedStairArea(face, decSolid, dedQQScale, crossLTColl)
                dedTJXStairArea = GetTJQOrQQDedStairArea(face, decSolid, dedTJXScale, crossLTColl)
                dedTJXHeight -= dedTJXStairArea
                If dedQQHeight - dedQQStairArea - dedTJXHeight > 0 Then
                    dedgirderBoardHeightSum += dedQQHeight - dedQQStairArea - dedTJXHeight
                End If
                dedTJXSum += dedTJXHeight
            Next i
        End If
        Dim minQQArea As Double = 0
        Dim minKqq As Double = 0
        Dim maxKqq As Double = 0
        Dim nqmDedMoreThanPOleAreaSum As Double = 0
        Dim nqmDedKqqAreaSum As Double = 0
        Dim polyLTArea As Double = 0
        Dim polyCrossTJXArea As Double = 0
        ' A fresh collection goes to GetDECSubArea. That collection, not the ids gathered above,
        ' is the one passed to GetDedectionsCheckContent at the end.
        colMCDCountAndCoor = New Collection
        Dim selfgird As Double = 0
        Me.GetDECSubArea(curEle, decSolid, CurGraphy, isDedGirder, isDedGirderBoardArea, face, Nothing, girderColl _
                         , floorColl, mcdColl, qqColl, tjxColl, crossLTColl, selfgird, polyLTArea, minKqq _
                         , maxKqq, nqmDedMoreThanPOleAreaSum, nqmDedKqqAreaSum, polyCrossTJXArea, colMCDCountAndCoor)
        ' Non-rectangular path: starts from the caller's polygon area, subtracts the helper areas
        ' as returned, and adds dedPoleLen × wallHeight divided by 1000 twice.
        If Not isRect Then
            calcResult.formula = "(" + CTDbl(polygonNQMArea) + " - " _
                                        + CTDbl(minQQArea) + "  - " _
                                        + CTDbl(minKqq) + " - " _
                                        + CTDbl(maxKqq) + " - " _
                                        + CTDbl(nqmDedMoreThanPOleAreaSum) + " - " _
                                        + CTDbl(nqmDedKqqAreaSum) + " - " _
                                        + CTDbl(polyLTArea) + " - " _
                                        + CTDbl(polyCrossTJXArea) + " + " _
                                        + CTDbl(dedPoleLen * wallHeight / 1000 / 1000)
            calcResult.result = polygonNQMArea - minQQArea _
                                    - minKqq _
                                    - maxKqq _
                                    - nqmDedMoreThanPOleAreaSum _
                                    - nqmDedKqqAreaSum _
                                    - polyLTArea _
                                    - polyCrossTJXArea + dedPoleLen * wallHeight / 1000 / 1000
        ElseIf isDedGirderBoardArea And Not isDedGirder Then
            ' Used when T01_016 is set without T01_006 or T01_017. The height is reduced by
            ' avgBtmPly, which the text prints as girderBoardHeight plus (avgBtmPly −
            ' girderBoardHeight), so the two printed terms sum to the deducted value.
            calcResult.formula = "(" + CTDbl(totalLen / 1000) + " + " + CTDbl(dedPoleLen / 1000) + ") * (" + CTDbl(wallHeight / 1000) _
                                    + " - " + CTDbl(girderBoardHeight / 1000) + " - " + CTDbl((avgBtmPly - girderBoardHeight) / 1000) _
                                    + ") - " + dedGirderEndCodeAndName + dedboardCodeAnOther _
                                    + " - " + CTDbl(dedgirderBoardHeightSum / 1000 / 1000) _
                                    + " - " + CTDbl(dedTJXSum / 1000 / 1000) _
                                    + " - " + CTDbl(polyCrossTJXArea)
            ' CLng rounds both factors and makes the product a Long before it is divided by 1000
            ' twice. For example, totalLen 3000, dedPoleLen 400, wallHeight 2800 and avgBtmPly 120
            ' give 3400 × 2680 = 9,112,000, or 9.112 before the other terms.
            calcResult.result = (CLng(totalLen + dedPoleLen) * CLng(wallHeight - avgBtmPly) _
                                    - dedQQAnOtherArea - dedgirderBoardHeightSum - dedTJXSum + dedGirderEndAnArea) / 1000 / 1000 _
                                    - polyCrossTJXArea
        Else
            ' Default rectangular path: the height is reduced by dedboardarea, which is non-zero
            ' only under T01_004 or T01_005. With the numbers above and a board of 100, (3400 ×
            ' 2700) / 1,000,000 = 9.18.
            calcResult.formula = "(" + CTDbl(totalLen / 1000) + " + " + CTDbl(dedPoleLen / 1000) + ") * (" + CTDbl(wallHeight / 1000) _
                                    + " - " + CTDbl(dedboardarea / 1000) _
                                    + ") - " + dedGirderEndCodeAndName + dedboardCodeAnOther _
                                    + "-" + CTDbl(dedgirderBoardHeightSum / 1000 / 1000) _
                                    + " - " + CTDbl(dedTJXSum / 1000 / 1000) _
                                    + " - " + CTDbl(dedLTArea / 1000 / 1000) _
                                    + " - " + CTDbl(polyCrossTJXArea)
            calcResult.result = (CLng(totalLen + dedPoleLen) * CLng(wallHeight - dedboardarea) _
                                    - dedQQAnOtherArea - dedgirderBoardHeightSum - dedTJXSum - dedLTArea + dedGirderEndAnArea) / 1000 / 1000 _
                                    - polyCrossTJXArea
        End If

        ' Under T01_010 each record adds a strip. Its height minH is half the difference of two of
        ' its items, clamped at zero. Its width loses the dedQQType amount for the record's id,
        ' looked up only under T01_001. Each text piece ends with "+"; the last is trimmed and
        ' each group is wrapped in parentheses before being appended to the formula.
        If isDedLT Then
            Dim dedLTDrs As String = String.Empty
            Dim dedLTDrs1 As String = String.Empty
            Dim dedLTDrs2 As String = String.Empty
            Dim boarderSideAllDescription As String = String.Empty
            Dim minH As Double = 0.0
            If Not boaradAddObj Is Nothing Then
                For k As Integer = 1 To boaradAddObj.Count Step 7
                    ' Example: items 300 and 100 give minH 100; a width item of 2000 with a QQ
                    ' amount of 500 adds 0.1 × 1.5 = 0.15 to the result.
                    minH = (boaradAddObj.Item(k) - boaradAddObj.Item(k + 2)) / 2
                    If minH < 0 Then
                        minH = 0.0
                    End If
                    Dim id As Integer = boaradAddObj.Item(k + 6)
                    Dim dedQQ As Double = 0
                    If isDedQQ Then
                        If dedQQType.ContainsKey(id) Then
                            dedQQ = dedQQType.Item(id)
                        End If
                    End If
                    dedLTDrs +=
                              "扣" + GetObjName(boaradAddObj.Item(k + 4) / 1000) + "+" + CTDbl(CInt(boaradAddObj.Item(k + 1)) / 1000) + "-" + CTDbl(dedQQ / 1000) + ")" + "*" + CTDbl(CInt(minH) / 1000) & "+"

                    calcResult.result += CInt(minH) / 1000 * (CInt(boaradAddObj.Item(k + 1)) - dedQQ) / 1000
                Next k
            End If

            If Not boaradAddObj1 Is Nothing Then
                ' Six-item records from the stair collections: the width is item k+1 less item
                ' k+4, and the id is item k+5.
                For k As Integer = 1 To boaradAddObj1.Count Step 6
                    minH = (boaradAddObj1.Item(k) - boaradAddObj1.Item(k + 2)) / 2
                    If minH < 0 Then
                        minH = 0.0
                    End If
                    Dim id As Integer = boaradAddObj1.Item(k + 5)
                    Dim dedQQ As Double = 0
                    If isDedQQ Then
                        If dedQQType.ContainsKey(id) Then
                            dedQQ = dedQQType.Item(id)
                        End If
                    End If
                    dedLTDrs1 +=
                              "扣(" + CTDbl(CInt(boaradAddObj1.Item(k + 1)) / 1000) + "-" + CTDbl(CInt(boaradAddObj1.Item(k + 4)) / 1000) + "-" + CTDbl(dedQQ / 1000) + ")*" + CTDbl(CInt(minH) / 1000) & "+"

                    calcResult.result += CInt(minH) / 1000 * (CInt(boaradAddObj1.Item(k + 1)) / 1000 - CInt(boaradAddObj1.Item(k + 4)) / 1000 - dedQQ / 1000)
                Next k
            End If
            If Not boaradAddObj2 Is Nothing Then
                ' Four-item records from GetNQMParam: minH uses items k and k+1, the width is item
                ' k+2 and the id item k+3. Here minH is not rounded with CInt before it
                ' multiplies.
                For k As Integer = 1 To boaradAddObj2.Count Step 4
                    minH = (boaradAddObj2.Item(k) - boaradAddObj2.Item(k + 1)) / 2
                    If minH < 0 Then
                        minH = 0.0
                    End If
                    Dim id As Integer = boaradAddObj2.Item(k + 3)
                    Dim dedQQ As Double = 0
                    If isDedQQ Then
                        If dedQQType.ContainsKey(id) Then
                            dedQQ = dedQQType.Item(id)
                        End If
                    End If
                    dedLTDrs2 +=
                              "扣" + GetObjName(boaradAddObj2.Item(k + 2) / 1000) + "-" + CTDbl(dedQQ / 1000) + ")" + "*" + CTDbl(CInt(minH) / 1000) & "+"

                    calcResult.result += (boaradAddObj2.Item(k + 2) / 1000 - dedQQ / 1000) * minH / 1000
                Next k
            End If
            If dedLTDrs1.Length > 0 Then
                dedLTDrs1 = "(" + dedLTDrs1.Substring(0, dedLTDrs1.Length - 1) + ")"
            End If
            If dedLTDrs.Length > 0 Then
                dedLTDrs = "(" + dedLTDrs.Substring(0, dedLTDrs.Length - 1) + ")"
            End If
            If dedLTDrs2.Length > 0 Then
                dedLTDrs2 = "(" + dedLTDrs2.Substring(0, dedLTDrs2.Length - 1) + ")"
            End If
            ' The groups are joined without separators, in the order boaradAddObj1, boaradAddObj,
            ' boaradAddObj2.
            boarderSideAllDescription = dedLTDrs1 + dedLTDrs + dedLTDrs2
            calcResult.formula += boarderSideAllDescription

        End If

        ' Runs after calcResult's formula and result are final, with the collection handed to
        ' GetDECSubArea, the current type and countItem.
        Call GetDedectionsCheckContent(curEle, colMCDCountAndCoor, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
