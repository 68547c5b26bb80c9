' Turns girder outlines from a Revit model into formwork figures for RoomDecorateClass. Each
' GetGriderParam overload gathers the girder's pole lengths and areas, crossing deductions,
' thickness and a height taken from absolute elevations, then appends one griderParam1 to the
' caller's list only when the net length and height pass a threshold. GetCalcGirderType sorts
' girder graphics into two keyed groups by whether another entry has nearly the same length.
' GetCalccGirder1 finds outline edges shared by two shapes, appends them to a growing array and
' measures a wall thickness from parallel edges or arc radii. The helpers read the shared fields
' curEle, colFloor, CurGraphy, m_doc and m_app.
Imports System.Drawing.Drawing2D
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.BoardClass
Imports CPTCalc.GriderClass
Imports CPTCalc.BoardClass.BoardAreaMergeClass
Imports CPTCalc.GriderClass.GriderPresentation
Imports CPTCalc.CeilingClass
Imports CPTCalc.CeilingClass.ceilingPresentationClass
Imports PRF
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports CadLib.ToSegment
Imports CPTCalc.ScaffoldingTransverse
Imports CadLib.GraphicsBlock
Imports GraphicsMathLib
Imports CadLib
Imports CPTCalc.PubModule
Imports CPTCalc.BoardCombin
Imports CPTCalc.PublicBatch
Imports GraphicsMathLib.OverlayClass
Imports Func.PublicFunc
Imports ClassDefinition
Imports Func
Imports ElevationLib.ElevationClass
Imports ElevationLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    '''梁底模的长和宽
    ''' </summary>
    ''' <param name="boardElem"></param>
    ''' <param name="girderElem"></param>
    ''' <param name="calcAreaObj"></param>
    ''' <param name="griderCalcObj"></param>
    ''' <param name="listGriderParam"></param>
    Private Sub GetGriderParam(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderElem As Element, calcAreaObj As GraphicsBlock, griderCalcObj As GraphicsBlock,
                               oriGirderGraphy As GraphicsBlock, ByRef listGriderParam As List(Of griderParam1), ByRef sngLineCol As Collection, Optional sngSide As Boolean = False)
        ' griderCalcObj drives the whole calculation: its CalcLen gives the length, and the pole,
        ' crossing and bottom-area helpers measure against it. boardElem, oriGirderGraphy,
        ' sngLineCol and sngSide are not read in this overload.
        Dim griderStr As String
        Dim griderLen As Integer
        Dim griderPly As Double
        Dim griderHeight As Double
        Dim boardPly As Double
        Dim crossArea As Double
        Dim crossLen As Double
        Dim griderxs As Double
        Dim param1 As New griderParam1
        Dim poleLen As Integer = 0
        Dim poleArea As Double
        Dim BottompoleArea As Double
        Dim griders() As GraphicsBlock = Nothing
        ' The collection from GetWallSideObj is used only when it holds exactly two items; the
        ' loop keeps the one with the largest absolute GetTwoObjDist from griderCalcObj, so a
        ' distance of 0 never selects an item.
        Dim midB As Collection = GetWallSideObj(girderElem) '' （梁的中间模板，梁模板）
        Dim griderCalcObj1 As GraphicsBlock = griderCalcObj
        Dim leftB As GraphicsBlock = Nothing
        If Not midB Is Nothing AndAlso midB.Count = 2 Then
            Dim MaxLen As Double = 0
            Dim midb1 As GraphicsBlock = Nothing
            Dim moveobj As GraphicsBlock
            For Each moveobj In midB
                Dim distmid As Double = Math.Abs(GetTwoObjDist(griderCalcObj, moveobj))
                If distmid > MaxLen Then
                    midb1 = moveobj
                    MaxLen = distmid
                End If
            Next
            If Not midb1 Is Nothing Then
                Dim pbb As PointDouble = New PointDouble()
                Dim pbe As PointDouble = New PointDouble()
                midb1.GetBegEndPoint(pbb, pbe)
            End If
        End If
        poleArea = 0
        BottompoleArea = 0
        ' poleArea and BottompoleArea are reset to 0 first, so the values read afterwards are
        ' whatever CalcModulePoleArea leaves in them; this overload passes Nothing as the second
        ' outline.
        Call CalcModulePoleArea(curEle, girderElem, griderCalcObj1, Nothing, True, False, colCrossPole, poleArea, BottompoleArea)
        If Not griderCalcObj1 Is Nothing Then
            ' poleLen accumulates with +=, so a second outline's pole length adds to the first;
            ' griders is handed on later to CalcGriderSubParam.
            poleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj1, calcAreaObj, griders)
        End If
        If Not leftB Is Nothing Then
            poleLen += CalcPoleLen(colCrossPole, girderElem, leftB, calcAreaObj, griders)
        End If

        ' boardPly is used only as input to CalcGriderSubParam; both height branches below reset
        ' it to 0 before it is stored.
        boardPly = GetGirderAverBoardPly(calcAreaObj, girderElem, True, colFloor)
        ' param1 is a local object, so these stored areas are discarded unless the final filter
        ' passes.
        param1.poleArea = poleArea
        param1.BottompoleArea = BottompoleArea
        griderStr = girderElem.Name.ToString
        griderStr = ReplaceName(griderStr)
        griderHeight = 0
        griderPly = 0
        ' Only griderPly from this call survives; griderHeight is recomputed below from absolute
        ' elevations.
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, griderHeight, griderPly)
        ' CalcLen is assigned to an Integer, so a fractional length is rounded to a whole number
        ' (VB rounds .5 to even).
        griderLen = griderCalcObj.CalcLen  '梁的长度
        Dim bigger As Integer
        Dim relater As Integer
        ' crossArea and crossLen start at 0, and relater and bigger start at the Integer default
        ' 0, so any of them CalcGriderSubParam leaves untouched counts as no deduction.
        crossArea = 0
        crossLen = 0
        '获取与梁交叉的横向龙骨的总面积
        CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem _
                , boardPly _
                , relater, bigger _
                , crossLen, crossArea, griders)

        griderxs = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)
        ' A GetGirderXS value within 0.00001 of 1 selects the first branch.
        If Math.Abs(griderxs - 1) < 0.00001 Then
            Dim qfDownHeight As Double = 0
            Dim qfUpHeight As Double = 0
            ' This fourth argument is named qfDownHeight here, while the Else branch puts
            ' qfUpHeight in the same position, so both branches subtract the value from the same
            ' output slot of GetQFAbsoluteUDHeight.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfDownHeight, qfUpHeight)

            Dim upHeight As Double = 0
            Dim downHeight As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, downHeight, upHeight)


            ' The height is the board top of curEle minus that girder elevation; e.g. a board top
            ' of 3000 and a girder value of 2300 give 700, while a girder value above the board
            ' top gives a negative height that the filter rejects.
            griderHeight = upHeight - qfDownHeight
            boardPly = 0  '顶板厚度

        Else
            Dim qfDownHeight As Double = 0
            Dim qfUpHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfUpHeight, qfDownHeight)

            Dim upHeight As Double = 0
            Dim downHeight As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, downHeight, upHeight)


            griderHeight = upHeight - qfUpHeight
            boardPly = 0  '顶板厚度

        End If


        ''厚度(片数)+长度（米）+超压拼接根数+间数+高度(公分)
        If griderLen - poleLen - relater - bigger >= 10 AndAlso griderHeight >= 0 Then
            param1.len = griderLen  '梁的长度
            param1.poleLen = poleLen
            ' param1.bigger is always stored as 0, although the computed bigger still reduces the
            ' filter value above and the side area below.
            param1.bigger = 0 '超压拼接
            param1.relater = relater '相关共享边（与大模板相关联的拼块）

            param1.height = griderHeight  '面板高 = 木方的长度
            ' param1.girderArea is handed to GetGirderBottomArea as its final argument, with the
            ' optional argument before it left at its default.
            param1.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, , param1.girderArea) '计算底模面积

            Dim dArea As Long
            ' The side area uses griderPly as the height factor and subtracts crossLen but not
            ' relater. Example: (6000 − 400 − 0 − 300) × 500 = 2,650,000; the Double product is
            ' rounded to fit the Long.
            dArea = (griderLen - poleLen - bigger - crossLen) * griderPly    '侧模的面积
            param1.ruleRelater = crossLen
            param1.Ply = griderPly
            param1.DArea = dArea
            param1.griderxs = griderxs

            param1.boardPly = boardPly
            param1.name = griderStr
            param1.crossArea = crossArea
            param1.griderCalcObj = griderCalcObj
            ' The log line lists the length, then whichever of poleLen and bigger is nonzero, then
            ' griderPly, each divided by 1000, with getString supplying the text between them. A
            ' negative poleLen matches none of the four branches, so nothing is logged.
            If poleLen > 0 And bigger > 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(poleLen / 1000) & getString(25) & CTDbl(bigger / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen > 0 And bigger = 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(poleLen / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen = 0 And bigger > 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(bigger / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen = 0 And bigger = 0 Then
                trace.WriteLine(CTDbl(griderLen / 1000) & getString(72) & CTDbl(griderPly / 1000))
            End If
            ' The entry is appended only here, so each accepted call adds exactly one item, tagged
            ' with the element id's integer value.
            param1.id = girderElem.Id.IntegerValue
            listGriderParam.Add(param1)
        End If

    End Sub
    ''' <summary>
    ''' Differs from the other overload in three ways: it passes girderSideLineGraphys to
    ''' CalcGriderSubParam, builds the offset copy leftB, and stores upHeight and downHeight.
    ''' </summary>
    Private Sub GetGriderParam(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderSideLineGraphys() As GraphicsBlock,
                         girderElem As Element, calcAreaObj As GraphicsBlock,
                         griderCalcObj As GraphicsBlock, oriGirderGraphy As GraphicsBlock,
                         ByRef listGriderParam As List(Of griderParam1), ByRef sngLineCol As Collection, Optional sngSide As Boolean = False)
        ' As in the first overload, griderCalcObj supplies the length and the entry is appended
        ' only after the final filter; boardElem, oriGirderGraphy, sngLineCol and sngSide are not
        ' read.
        Dim griderStr As String
        Dim griderLen As Integer
        Dim griderPly As Double
        Dim griderHeight As Double
        Dim boardPly As Double
        Dim crossArea As Double
        Dim crossLen As Double
        Dim griderxs As Double
        Dim param1 As New griderParam1
        Dim poleLen As Integer = 0
        Dim poleArea As Double
        Dim BottompoleArea As Double
        Dim griders() As GraphicsBlock = Nothing
        Dim midB As Collection = GetWallSideObj(girderElem) '' （梁的中间模板，梁模板）
        Dim griderCalcObj1 As GraphicsBlock = griderCalcObj
        Dim leftB As GraphicsBlock = Nothing
        If Not midB Is Nothing AndAlso midB.Count = 2 Then
            Dim MaxLen As Double = 0
            Dim midb1 As GraphicsBlock = Nothing
            Dim moveobj As GraphicsBlock
            For Each moveobj In midB
                Dim distmid As Double = Math.Abs(GetTwoObjDist(griderCalcObj, moveobj))
                If distmid > MaxLen Then
                    midb1 = moveobj
                    MaxLen = distmid
                End If
            Next
            If Not midb1 Is Nothing Then
                Dim pbb As PointDouble = New PointDouble()
                Dim pbe As PointDouble = New PointDouble()
                midb1.GetBegEndPoint(pbb, pbe)
                ' leftB is griderCalcObj moved by MaxLen with reference to the begin point of the
                ' farthest side outline. If the collection does not hold exactly two items, leftB
                ' stays Nothing and only the girder line is measured.
                leftB = GetMoveObj(griderCalcObj, MaxLen, pbb) ''
            End If
        End If

        poleArea = 0
        BottompoleArea = 0
        ' Here leftB is passed as the second outline, so pole area is taken along both lines.
        Call CalcModulePoleArea(curEle, girderElem, griderCalcObj1, leftB, True, False, colCrossPole, poleArea, BottompoleArea)    '计算超压面积

        If Not griderCalcObj1 Is Nothing Then
            poleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj1, calcAreaObj, griders)
        End If
        If Not leftB Is Nothing Then
            ' The two results add: e.g. 300 on the girder line plus 250 on leftB gives poleLen
            ' 550, which is subtracted in the filter and in the side area.
            poleLen += CalcPoleLen(colCrossPole, girderElem, leftB, calcAreaObj, griders)

        End If

        ' As in the first overload, this value only feeds CalcGriderSubParam before both branches
        ' reset boardPly to 0.
        boardPly = GetGirderAverBoardPly(calcAreaObj, girderElem, True, colFloor)   '木方长度

        griderStr = girderElem.Name.ToString
        griderStr = ReplaceName(griderStr)
        griderHeight = 0
        griderPly = 0
        ' Only griderPly from this call is kept; the height is replaced from absolute elevations
        ' below.
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, griderHeight, griderPly)
        griderLen = griderCalcObj.CalcLen ''梁的实际长度
        Dim bigger As Integer
        Dim relater As Integer
        ' Besides the arguments of the first overload, girderSideLineGraphys is passed to
        ' CalcGriderSubParam; relater and bigger start at their default 0.
        crossArea = 0
        crossLen = 0
        '获取与梁交叉的横向龙骨的总面积
        CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem, girderSideLineGraphys _
                                , boardPly, relater, bigger, crossLen, crossArea, griders)

        griderxs = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)
        If Math.Abs(griderxs - 1) < 0.00001 Then
            Dim qfDownHeight As Double = 0
            Dim qfUpHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfDownHeight, qfUpHeight)

            Dim upHeight As Double = 0
            Dim downHeight As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, downHeight, upHeight)


            griderHeight = upHeight - qfDownHeight
            param1.upHeight = upHeight
            ' param1.downHeight gets the same girder value that is subtracted; in the Else branch
            ' qfUpHeight occupies that same output slot, so both branches store and subtract the
            ' same value.
            param1.downHeight = qfDownHeight
            boardPly = 0  '顶板厚度

        Else
            Dim qfDownHeight As Double = 0
            Dim qfUpHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfUpHeight, qfDownHeight)

            Dim upHeight As Double = 0
            Dim downHeight As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, downHeight, upHeight)


            griderHeight = upHeight - qfUpHeight
            param1.upHeight = upHeight
            param1.downHeight = qfUpHeight
            boardPly = 0  '顶板厚度
        End If



        ''厚度(片数)+长度（米）+超压拼接根数+间数+高度(公分)
        If griderLen - poleLen - relater - bigger >= 10 AndAlso griderHeight >= 0 Then
            param1.len = griderLen  '梁的长度
            param1.poleLen = poleLen
            param1.bigger = 0 '超压拼接
            param1.relater = relater '相关共享边（与大模板相关联的拼块）

            param1.height = griderHeight  '面板高 = 木方的长度

            param1.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, , param1.girderArea) '计算底模面积

            Dim dArea As Long
            ' Same side-area formula as the first overload: for example, (6000 − 550 − 0 − 300) ×
            ' 500 = 2,575,000, rounded to fit the Long.
            dArea = (griderLen - poleLen - bigger - crossLen) * griderPly    '侧模的面积
            param1.Ply = griderPly
            param1.poleArea = poleArea
            param1.BottompoleArea = BottompoleArea
            param1.DArea = dArea    '侧模面积
            param1.griderxs = griderxs

            param1.boardPly = boardPly '模板厚度

            param1.name = griderStr
            param1.crossArea = crossArea '横向龙骨面积
            param1.griderCalcObj = griderCalcObj
            If poleLen > 0 And bigger > 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(poleLen / 1000) & getString(25) & CTDbl(bigger / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen > 0 And bigger = 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(poleLen / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen = 0 And bigger > 0 Then
                trace.WriteLine(getString(61) & CTDbl(griderLen / 1000) & getString(25) & CTDbl(bigger / 1000) & getString(62) & CTDbl(griderPly / 1000))
            ElseIf poleLen = 0 And bigger = 0 Then
                trace.WriteLine(CTDbl(griderLen / 1000) & getString(72) & CTDbl(griderPly / 1000))
            End If
            param1.id = girderElem.Id.IntegerValue
            ' Only accepted girders reach this line, so each accepted call appends one item.
            listGriderParam.Add(param1)
        End If

    End Sub

    ''' <summary>
    ''' 获取梁的类型
    ''' </summary>
    ''' <param name="Calgirders"></param>
    ''' <param name="calCol"></param>
    ''' <remarks></remarks>
    Private Sub GetCalcGirderType(Calgirders() As GraphicsBlock, ByRef calCol As Collection)
        ' Sorts girder graphics into groups in calCol keyed by getString(83) and getString(85): an
        ' entry goes under 85 when a later entry has a CalcLen within 1 of it, otherwise under 83.
        ' Matched partners are set to Nothing in Calgirders itself, so the caller sees those slots
        ' cleared.
        Dim i As Integer, j As Integer
        Dim colObj As Collection
        ' A Nothing array leaves calCol as passed; an empty array yields a new empty Collection.
        If Calgirders Is Nothing Then
            Exit Sub
        End If
        calCol = New Collection
        ' A single girder goes straight to the 83 group, even if that element is Nothing.
        If Calgirders.Length = 1 Then
            colObj = New Collection
            ' VB Collection.Add throws on a duplicate key, so the key is checked first; the fresh
            ' colObj is used only when the group does not exist yet.
            If calCol.Contains(getString(83)) = False Then
                calCol.Add(colObj, getString(83))
            End If
            CType(calCol(getString(83)), Collection).Add(Calgirders(0))
            Exit Sub
        End If
        ' Example with lengths 3000, 3000.5, 3000 and 4000: i=0 pairs with j=1 (difference 0.5),
        ' so item 0 joins 85 and slot 1 is cleared; i=2 finds no later match and joins 83, as does
        ' i=3. Each matched pair adds only one entry.
        For i = 0 To Calgirders.Length - 1
            If Calgirders(i) Is Nothing = False Then
                j = 0
                For j = i + 1 To Calgirders.Length - 1
                    If Calgirders(j) Is Nothing = False Then
                        If Math.Abs(Calgirders(i).CalcLen - Calgirders(j).CalcLen) < 1 Then
                            colObj = New Collection
                            If calCol.Contains(getString(85)) = False Then
                                calCol.Add(colObj, getString(85))
                            End If
                            CType(calCol(getString(85)), Collection).Add(Calgirders(i))
                            Calgirders(j) = Nothing
                            Exit For
                        End If
                    End If
                Next
                ' An inner loop that finishes without a match leaves j equal to Calgirders.Length;
                ' for the last index the loop never runs and j is i+1, also Length. Exit For
                ' leaves j below Length, skipping this add.
                If j >= Calgirders.Length Then
                    colObj = New Collection
                    If calCol.Contains(getString(83)) = False Then
                        calCol.Add(colObj, getString(83))
                    End If
                    CType(calCol(getString(83)), Collection).Add(Calgirders(i))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds edges of SrcObj's outline that overlap destObj, keeps those matching destLineObj's
    ''' kind, appends them to CalcGriders and sets toWallPly. CalcGriders is only extended, so
    ''' repeated calls accumulate edges; an early exit before the reset leaves toWallPly as passed.
    ''' </summary>
    Private Sub GetCalccGirder1(SrcObj As GraphicsBlock, destObj As GraphicsBlock, destLineObj As GraphicsBlock, ByRef CalcGriders() As GraphicsBlock, ByRef toWallPly As Double)

        ' Or evaluates both sides; either Nothing ends the call with nothing changed.
        If SrcObj Is Nothing Or destObj Is Nothing Then Exit Sub
        Dim SrcPath As GraphicsPath = Nothing
        ' Both outlines must convert to a GraphicsPath; a path left Nothing ends the call.
        GraphyTransPath(SrcObj, SrcPath)
        If SrcPath Is Nothing Then Exit Sub
        Dim DestPath As GraphicsPath = Nothing
        GraphyTransPath(destObj, DestPath)
        If DestPath Is Nothing Then Exit Sub
        Dim OverlineAry1() As PolyLineBlock = Nothing
        Dim ovelineAry2() As ArcBlock = Nothing
        Dim gSrcObjMbr As MBRDoubleVar
        Dim gSrcObjAry As Collection = Nothing
        Dim gDestObjMbr As MBRDoubleVar
        Dim gDestObjAry As Collection = Nothing
        ' Each shape's MBR and component collection are computed once and reused by both
        ' GetOverLineArc calls.
        gSrcObjMbr = GetMbrByAreaObj(SrcObj, gSrcObjAry)
        gDestObjMbr = GetMbrByAreaObj(destObj, gDestObjAry)


        ' The first pass collects overlap of destObj against SrcObj's path; the reverse pass fills
        ' OverlineAry12, whose lines later measure toWallPly for straight edges.
        GetOverLineArc(destObj, gDestObjMbr, gDestObjAry, SrcObj, gSrcObjMbr, gSrcObjAry, SrcPath,
               OverlineAry1, ovelineAry2, True)

        Dim OverlineAry12() As PolyLineBlock = Nothing
        Dim ovelineAry22() As ArcBlock = Nothing
        GetOverLineArc(SrcObj, gSrcObjMbr, gSrcObjAry, destObj, gDestObjMbr, gDestObjAry, DestPath,
 OverlineAry12, ovelineAry22, True)


        ' Without any overlap from the first pass there is nothing to keep.
        If OverlineAry1 Is Nothing AndAlso ovelineAry2 Is Nothing Then Exit Sub


        Dim reLine() As PolyLineBlock = Nothing
        Dim reArc() As ArcBlock = Nothing

        ' FilterLineGraphy narrows the overlap to reLine and reArc relative to SrcObj; below, only
        ' the kind matching destLineObj is read.
        FilterLineGraphy(OverlineAry1, ovelineAry2, SrcObj, reLine, reArc)
        If reLine Is Nothing AndAlso reArc Is Nothing Then Exit Sub


        Dim destBegPoint As New PointDouble
        Dim destEndPoint As New PointDouble
        ' destLineObj's end points give the direction that straight edges must be parallel to.
        destLineObj.GetBegEndPoint(destBegPoint, destEndPoint)


        ' The reset comes after all early exits, so it applies only when some overlap survived
        ' filtering.
        toWallPly = 0


        ' Arcs are handled only when destObj is a UnionBlock; the radii of its arc members come
        ' from their bounding rectangles.
        If TypeOf destLineObj Is ArcBlock Then
            If Not reArc Is Nothing Then
                Dim srcBeg As New PointDouble
                Dim srcEnd As New PointDouble
                destLineObj.GetBegEndPoint(srcBeg, srcEnd)

                Dim iloopindex As Integer


                Dim radiusAry() As Double = Nothing
                Dim radiusObj As GraphicsBlock = Nothing
                If TypeOf destObj Is UnionBlock Then
                    For Each radiusObj In DirectCast(destObj, UnionBlock).data
                        If TypeOf radiusObj Is ArcBlock Then
                            If radiusAry Is Nothing Then
                                ReDim radiusAry(0)
                            Else
                                ReDim Preserve radiusAry(radiusAry.Length)
                            End If
                            radiusAry(radiusAry.Length - 1) = GraphicsMathLib.ComponentMath.GetRadiusByMbr(radiusObj.DblMbr)
                        End If
                    Next
                    If radiusAry.Length = 2 Then
                        ' With exactly two radii, half their difference is added per kept arc.
                        ' Example: radii 5000 and 5200 give 100, and keeping two arcs gives
                        ' toWallPly 200.
                        Dim plyDifference As Double = Math.Abs(radiusAry(0) - radiusAry(1)) / 2
                        For iloopindex = 0 To reArc.Length - 1
                            ' 原脚手架计算给梁调用时总是出错，此处未加判断语句
                            If Not IsOverGraphy1(SrcObj, destObj) OrElse Not IsOnObjPath(SrcObj, reArc(iloopindex)) Then
                                If CalcGriders Is Nothing Then
                                    ReDim CalcGriders(0)
                                Else
                                    ReDim Preserve CalcGriders(CalcGriders.Length)
                                End If
                                CalcGriders(CalcGriders.Length - 1) = reArc(iloopindex)
                                toWallPly += plyDifference
                            End If
                        Next
                        Exit Sub
                    End If
                End If
            End If
        ElseIf TypeOf destLineObj Is PolyLineBlock Then
            If Not reLine Is Nothing Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                Dim iloopindex As Integer

                ' Each kept edge parallel to destLineObj is appended; non-parallel edges are
                ' dropped.
                For iloopindex = 0 To reLine.Length - 1
                    ' 原脚手架计算给梁调用时总是出错，此处未加判断语句
                    If Not IsOverGraphy1(SrcObj, destObj) OrElse Not IsOnObjPath(SrcObj, reLine(iloopindex)) Then
                        reLine(iloopindex).GetBegEndPoint(pt1, pt2)
                        If IsParallel(destBegPoint, destEndPoint, pt1, pt2) Then


                            ' toWallPly is overwritten, not summed, for each parallel edge, so
                            ' after the loop it reflects the last appended edge.
                            If OverlineAry12 Is Nothing Then
                                toWallPly = 0
                            Else
                                Dim j As Integer
                                ' Takes the distance from each parallel reverse-pass line's begin
                                ' point to the edge line and stops at the first distance of at
                                ' least 10; otherwise the last parallel distance remains. Example:
                                ' 4 then 120 stops at 120; 4 then 6 leaves 6.
                                For j = 0 To OverlineAry12.Length - 1
                                    Dim begPoint As New PointDouble
                                    Dim endPoint As New PointDouble
                                    OverlineAry12(j).GetBegEndPoint(begPoint, endPoint)
                                    If IsParallel(begPoint, endPoint, pt1, pt2) Then

                                        toWallPly = GetPtToLine(pt1, pt2, begPoint)
                                        If toWallPly >= 10 Then   ''要大于等于10mm才 add
                                            Exit For
                                        End If

                                    End If

                                Next
                            End If

                            ' The edge is appended whatever toWallPly turned out to be; ReDim
                            ' Preserve grows the array by one each time.
                            If CalcGriders Is Nothing Then
                                ReDim CalcGriders(0)
                            Else
                                ReDim Preserve CalcGriders(CalcGriders.Length)
                            End If
                            CalcGriders(CalcGriders.Length - 1) = reLine(iloopindex)
                        End If


                    End If

                Next


            End If
        End If
    End Sub

End Class
