' Measures how much of a wrapped-decoration outline runs along columns and crossing walls, so that
' wrapped-column lengths, full-height lengths and partial-height areas can be computed. GetPole1
' finds the wall side nearest the decoration and then measures each column that crosses the
' decoration's height band. The CalcPoleLen and CalcWallLen overloads handle columns and crossing
' walls on the wall's own level. Each overload clips the element's plan outline against a cut
' shape and appends the outline to the shared PoleObj array. The CalcWallLen overloads test each
' wall piece against the outlines already in PoleObj, so what earlier calls appended changes how
' later walls are counted. Every element id that contributes is stored once, keyed by its id
' string, in a check collection.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports ProjectDataBaseLib
Imports RevitLib
Imports Microsoft.SqlServer.Server
Imports CadLib
Imports System.Object
Imports GraphicsMathLib.PubModule
Imports CptLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    '---------------------------------------------
    '说明：主要是检查包柱中是源砼柱是否包含墙饰面
    '------------------------------------------
    Private Sub GetPole1(colCrossPole As Collection, wlist As List(Of Wall), DedMcmPRECISION As Double,
                         colCrossFloor As Collection, colCrossGirder As Collection, girderCondition As Double,
                         cutObj As GraphicsBlock, curElem As Element, bwObj As GraphicsBlock,
                         ByRef PoleLenght As Double(), ByRef PoleHeight As Integer(),
                         ByRef PoleGirderBoardHeight As Integer(), ByRef poleGirderArea As Double(),
                         ByRef PoleInWall As Boolean, ByRef poleFids As Integer(), ByRef col3DCheckId As Collection)
        ' Nothing is measured without crossing columns. The output arrays and PoleInWall are then
        ' left exactly as the caller passed them.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Exit Sub
        Dim DownHeight1 As Integer
        Dim UpHeight1 As Integer
        ' The decoration's vertical band comes from class fields rather than parameters. Each
        ' column is later compared against this band with IsCross.
        UpHeight1 = lineDecoUpheight
        DownHeight1 = lineDecoDownheight
        If wlist Is Nothing OrElse wlist.Count = 0 Then Exit Sub

        Dim CurWall As Wall = Nothing
        Dim CurWallObj As GraphicsBlock = Nothing
        ' The distance starts at a very large value so that the first wall side which overlaps
        ' bwObj always replaces it.
        Dim mindist As Double = Integer.MaxValue
        For Each aw In wlist
            Dim wallSides As GraphicsBlock() = GetWallSideParallelMidLine(aw, True)
            If wallSides Is Nothing Then Continue For
            For Each wallside In wallSides
                Dim curdist = GetTwoObjDist(bwObj, wallside)
                ' A side only qualifies if bwObj shares some length with it, not just because it
                ' is near. A parallel side that lies beyond the decoration's ends is therefore
                ' ignored.
                If Abs(curdist) < mindist AndAlso BaseGraphy.GetCrossPartLen(bwObj, wallside) > 0 Then
                    CurWallObj = wallside
                    mindist = Abs(curdist)
                    CurWall = aw
                End If
            Next
            ' The search stops after the first wall in list order that produced a qualifying side.
            ' Later walls are not compared, even if one of their sides is nearer.
            If CurWall IsNot Nothing Then Exit For
        Next
        If CurWall Is Nothing Then Exit Sub
        Dim CurWallLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, CurWall)
        Dim wallObjBegPoint As New PointDouble
        Dim wallObjEndPoint As New PointDouble
        CurWallLineObj.GetBegEndPoint(wallObjBegPoint, wallObjEndPoint)
        Dim wallMidObjBegPoint As New PointDouble
        Dim wallMidObjEndPoint As New PointDouble
        CurWallObj.GetBegEndPoint(wallMidObjBegPoint, wallMidObjEndPoint)
        Dim bwObjBegPoint As New PointDouble
        bwObj.GetBegEndPoint(bwObjBegPoint)
        ' bwObj is shifted by the found distance toward the chosen side's start point, which gives
        ' a copy of the decoration line lying on that wall side. GetPoleExtendPly and GetPoleLen
        ' use this copy as their reference line.
        Dim CurWallMidLineObj = GraphicsMathLib.LayerObjectClass.GetMoveObj(bwObj, mindist, wallMidObjBegPoint)
        For Each cElem As Element In colCrossPole
            Dim PoleDownHeight As Integer = 0
            Dim PoleUpHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, cElem, PoleUpHeight, PoleDownHeight)
            ' Columns whose absolute height range does not overlap the decoration band are skipped
            ' entirely.
            If IsCross(UpHeight1, DownHeight1, PoleUpHeight, PoleDownHeight) Then
                Dim PoleIObj As GraphicsBlock = Nothing
                Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, cElem, PoleIObj)
                If PoleIObj Is Nothing OrElse PoleIObj.CalcArea <= 0 Then Continue For
                ' CrossFlag stays true only if CurGraphy overlaps the column and every overlapping
                ' piece lies on the column's outline path. In that case the length is taken
                ' directly from the cut shape. Otherwise it is computed from the wall geometry
                ' below.
                Dim CrossFlag = True
                Dim CurObj1() As GraphicsBlock = Nothing
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, PoleIObj, CurObj1)
                If CurObj1 IsNot Nothing Then
                    For Each aobj In CurObj1
                        If Not GraphicsMathLib.OverlayClass.IsOnObjPath(PoleIObj, aobj) Then
                            CrossFlag = False
                        End If
                    Next
                Else
                    CrossFlag = False
                End If
                Dim colPolePathObj As New Collection
                Dim poleLen = 0.0
                If CrossFlag Then
                    Dim obj1() As GraphicsBlock = Nothing
                    Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutObj, PoleIObj, obj1)
                    ' If the cut shape has no overlap with the column, the column contributes
                    ' nothing. The loop then continues with the next column.
                    If obj1 Is Nothing Then Continue For
                    For Each aobj In obj1
                        If GraphicsMathLib.OverlayClass.IsOnObjPath(PoleIObj, aobj) Then
                            colPolePathObj.Add(aobj)
                            poleLen += aobj.CalcLen
                        End If
                    Next
                Else
                    If cutObj Is Nothing Then
                        poleLen = 0
                    Else
                        ' Both flags are filled by GetPoleExtendPly. isSinglePly is then passed on
                        ' to GetPoleLen.
                        Dim isSinglePly = False
                        Dim poleExtendPly As Boolean = False
                        Dim wallPly = GetPoleExtendPly(curEle, CurWallMidLineObj, CurWall, cElem, colRoom, colWall, colLineBaowen, isSinglePly, poleExtendPly)
                        ' The reference line is moved back by half of BaoWenPly, so GetPoleLen
                        ' receives both the side line and the mid-thickness line of the wrap
                        ' layer.
                        Dim CurWallNewMidLineObj = GraphicsMathLib.LayerObjectClass.GetMoveObj(CurWallMidLineObj, -BaoWenPly / 2, wallObjBegPoint)
                        poleLen = GetPoleLen(curEle, wlist, CurWallNewMidLineObj, CurWallMidLineObj, BaoWenPly, DedMcmPRECISION,
                                                         CurWall, cElem, wallPly, colRoom, colWall, colLineBaowen, isSinglePly, colPolePathObj)
                    End If
                End If

                ' A column needs both path pieces and a non-zero length to be recorded. This keeps
                ' the four output arrays free of empty entries.
                If colPolePathObj.Count = 0 OrElse poleLen = 0 Then
                    Continue For
                End If
                ' The four arrays grow together by one slot each. Index i therefore describes the
                ' same column in PoleLenght, PoleHeight, PoleGirderBoardHeight and poleGirderArea.
                If PoleLenght Is Nothing Then
                    ReDim PoleLenght(0)
                Else
                    ReDim Preserve PoleLenght(UBound(PoleLenght) + 1)
                End If
                If PoleHeight Is Nothing Then
                    ReDim PoleHeight(0)
                Else
                    ReDim Preserve PoleHeight(UBound(PoleHeight) + 1)
                End If
                If PoleGirderBoardHeight Is Nothing Then
                    ReDim PoleGirderBoardHeight(0)
                Else
                    ReDim Preserve PoleGirderBoardHeight(UBound(PoleGirderBoardHeight) + 1)
                End If

                If poleGirderArea Is Nothing Then
                    ReDim poleGirderArea(0)
                Else
                    ReDim Preserve poleGirderArea(UBound(poleGirderArea) + 1)
                End If

                PoleLenght(UBound(PoleLenght)) = poleLen
                ' Height is taken as the absolute difference of the column's up and down
                ' elevations, so the order of the two values does not matter. For example, up 3000
                ' and down 0 give 3000.
                PoleHeight(UBound(PoleHeight)) = Abs(PoleDownHeight - PoleUpHeight)
                ' The last slot of poleGirderArea, which was just created, is handed to
                ' GirderHeightAddBoardPly together with the column's path pieces, floors and
                ' girders.
                PoleGirderBoardHeight(UBound(PoleGirderBoardHeight)) = GirderHeightAddBoardPly(cElem, colPolePathObj, colCrossFloor, colCrossGirder, girderCondition,
                                                                                               poleGirderArea(UBound(poleGirderArea)), col3DCheckId)
                ' The flag is only ever set to true here. Once any column is recorded it stays
                ' true for the caller.
                PoleInWall = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the FJ_PFID property of curEle as an integer. A non-numeric text gives 0, and a
    ''' numeric text is rounded by CInt, so "12.6" becomes 13. A missing or empty value falls
    ''' through without assignment, so the function returns Integer's default of 0.
    ''' </summary>
    Private Function GetIntWallpfid() As Integer
        Dim strPFId As String
        strPFId = RevitDBOClass.GetProperValue(curEle, m_doc, FJ_PFID)
        If strPFId IsNot Nothing AndAlso strPFId.Length > 0 Then
            If IsNumeric(strPFId) Then
                GetIntWallpfid = CInt(strPFId)
            Else
                GetIntWallpfid = 0
            End If

        End If

    End Function

    ''' <summary>
    ''' Sums, for each column on the wall's level whose height range crosses the wall's, the length
    ''' of the cut shape lying over the column's area outline. Each counted column's outline is
    ''' appended to PoleObj and its id is added to colPole.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, wallElem As Element, cutobj As GraphicsBlock, ByRef PoleObj() As GraphicsBlock, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        Dim totalLen As Double = 0
        Dim wallElevationID As ElementId = Elevation.GetElementElevationID(m_doc, wallElem)
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Exit Function
        Dim UpHeight1 As Integer = 0
        Dim DownHeight1 As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, UpHeight1, DownHeight1)
        For Each apole As Element In colCrossPole
            ' Columns on a different level from the wall are skipped, even if their heights would
            ' overlap.
            If Elevation.GetElementElevationID(m_doc, apole).IntegerValue <> wallElevationID.IntegerValue Then Continue For
            Dim poleUpHeight = 0
            Dim poleDownHeight = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, apole, poleUpHeight, poleDownHeight)
            If IsCross(UpHeight1, DownHeight1, poleUpHeight, poleDownHeight) Then
                Dim objs() As GraphicsBlock = Nothing
                Dim curpoleobj As GraphicsBlock = Nothing
                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, apole, curpoleobj)
                If curpoleobj Is Nothing OrElse curpoleobj.CalcArea <= 0 Then Continue For
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutobj, curpoleobj, objs)
                ' The running length is an Integer, so each sum is rounded to whole units. A
                ' column whose pieces round to zero is skipped and is neither appended nor
                ' recorded.
                Dim len As Integer = 0
                If objs IsNot Nothing Then
                    For Each aobj In objs
                        len = len + aobj.CalcLen
                    Next
                End If
                If len = 0 Then Continue For
                totalLen = totalLen + len
                If PoleObj Is Nothing Then
                    ReDim PoleObj(0)
                Else
                    ReDim Preserve PoleObj(UBound(PoleObj) + 1)
                End If
                PoleObj(UBound(PoleObj)) = curpoleobj
                ' VB Collection.Add throws on a duplicate key, so the id-string key is checked
                ' first. A column met by several calls is then stored only once.
                If Not QM3DCheckIdClass.colPole.Contains(apole.Id.IntegerValue.ToString()) Then
                    QM3DCheckIdClass.colPole.Add(apole.Id.IntegerValue, apole.Id.IntegerValue.ToString())
                End If
            End If
        Next
        CalcPoleLen = totalLen
    End Function

    ''' <summary>
    ''' Like the simpler overload, but it splits columns by how much of the wall height they cover.
    ''' Full-height columns add to the returned length and to colPoleSubId. Partial-height columns
    ''' add length × crossing height to area instead. Every counted column is also queued in
    ''' poleOverObjs for the overlap correction in CalcWallLen.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, wallElem As Element, cutobj As GraphicsBlock, ByRef PoleObj() As GraphicsBlock,
                                 ByRef colPoleSubId As List(Of Integer),
                                 ByRef poleOverObjs As List(Of OverObjClass),
                                 ByRef area As Double, ByRef col3DCheckId As Collection) As Double
        Dim totalLen As Double = 0
        Dim wallElevationID As ElementId = Elevation.GetElementElevationID(m_doc, wallElem)
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Exit Function
        Dim UpHeight1 As Integer = 0
        Dim DownHeight1 As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, UpHeight1, DownHeight1)
        For Each apole As Element In colCrossPole
            If Elevation.GetElementElevationID(m_doc, apole).IntegerValue <> wallElevationID.IntegerValue Then Continue For
            Dim poleUpHeight = 0
            Dim poleDownHeight = 0
            Dim CrossHeight As Double = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, apole, poleUpHeight, poleDownHeight)

            If IsCross(UpHeight1, DownHeight1, poleUpHeight, poleDownHeight, CrossHeight) Then
                Dim objs() As GraphicsBlock = Nothing
                Dim curpoleobj As GraphicsBlock = Nothing
                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, apole, curpoleobj)
                If curpoleobj Is Nothing OrElse curpoleobj.CalcArea <= 0 Then Continue For
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutobj, curpoleobj, objs)
                Dim len As Integer = 0
                If objs IsNot Nothing Then
                    For Each aobj In objs
                        len = len + aobj.CalcLen
                    Next
                End If
                If len = 0 Then Continue For
                ' The comparison is against the wall's own height. For a wall from 0 to 3000, a
                ' column crossing only 2000 with 400 of cut length adds 400 × 2000 = 800000 to
                ' area. A column crossing the full 3000 adds 400 to the returned length.
                If CrossHeight < UpHeight1 - DownHeight1 Then
                    area = area + len * CrossHeight
                Else
                    totalLen = totalLen + len
                    colPoleSubId.Add(apole.Id.IntegerValue)
                End If

                If PoleObj Is Nothing Then
                    ReDim PoleObj(0)
                Else
                    ReDim Preserve PoleObj(UBound(PoleObj) + 1)
                End If
                PoleObj(UBound(PoleObj)) = curpoleobj

                Dim overObj = New OverObjClass()
                overObj.obj = curpoleobj
                overObj.id = apole.Id.IntegerValue
                overObj.upHeight = poleUpHeight
                overObj.downHeight = poleDownHeight
                ' Every column entry gets priority 1. Together with the heights, this priority is
                ' what OrderAreaGraphysByElevation and GetOrderObjParamWithoutRepeat later work
                ' from.
                overObj.priority = 1
                poleOverObjs.Add(overObj)

                If Not col3DCheckId.Contains(apole.Id.IntegerValue.ToString()) Then
                    col3DCheckId.Add(apole.Id.IntegerValue, apole.Id.IntegerValue.ToString())
                End If
            End If
        Next
        CalcPoleLen = totalLen
    End Function

    ''' <summary>
    ''' Measures other walls on the same level that cross the wall's height range. The cut shape is
    ''' clipped against each wall's area outline, and each clipped piece is classified by whether it
    ''' overlaps an outline already in PoleObj. Non-overlapping pieces follow the same full-height
    ''' versus partial-height split as the column overload. Each wall with clipped pieces is then
    ''' appended to PoleObj and poleOverObjs, so later walls in the loop are tested against it too.
    ''' </summary>
    Private Function CalcWallLen(colCrossWall As Collection, wallElem As Element, cutobj As GraphicsBlock, ByRef PoleObj() As GraphicsBlock,
                                 ByRef colPoleSubId As List(Of Integer),
                                 ByRef poleOverObjs As List(Of OverObjClass),
                                 ByRef area As Double, ByRef col3DCheckId As Collection) As Double
        Dim totalLen As Double = 0
        Dim wallElevationID As ElementId = Elevation.GetElementElevationID(m_doc, wallElem)
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        Dim UpHeight1 As Integer = 0
        Dim DownHeight1 As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, UpHeight1, DownHeight1)
        For Each aWall As Element In colCrossWall
            ' The wall being decorated also appears among its crossing walls and is excluded here.
            If aWall.Id.IntegerValue = wallElem.Id.IntegerValue Then Continue For
            If Elevation.GetElementElevationID(m_doc, aWall).IntegerValue <> wallElevationID.IntegerValue Then Continue For
            Dim bwUpHeight = 0
            Dim bwDownHeight = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, aWall, bwUpHeight, bwDownHeight)
            Dim CrossHeight As Double = 0
            If IsCross(UpHeight1, DownHeight1, bwUpHeight, bwDownHeight, CrossHeight) Then
                Dim objs() As GraphicsBlock = Nothing
                Dim bwObj As GraphicsBlock = Nothing
                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, aWall, bwObj)
                If bwObj Is Nothing OrElse bwObj.CalcArea <= 0 Then Continue For
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutobj, bwObj, objs)
                If objs IsNot Nothing Then
                    For Each aobj In objs
                        Dim asplitObjLen As Integer = aobj.CalcLen
                        Dim index As Integer = 0
                        Dim hasPoleContain As Boolean = False
                        If PoleObj IsNot Nothing Then
                            For index = 0 To UBound(PoleObj)
                                Dim overObjs() As GraphicsBlock = Nothing
                                ' One non-empty overlap with any earlier outline is enough to
                                ' treat the whole piece as covered. The search stops at the first
                                ' such outline.
                                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, aobj, PoleObj(index), overObjs)
                                If overObjs IsNot Nothing AndAlso overObjs.Length > 0 Then
                                    hasPoleContain = True
                                    Exit For
                                End If
                            Next
                        End If
                        If hasPoleContain Then
                            ' For a covered piece, the full piece length × crossing height is
                            ' added first. Then, for each ordered earlier object, its overlapped
                            ' length × its own crossing height is subtracted, so only the part not
                            ' already counted remains. For example, with a 600 piece at crossing
                            ' height 3000 and a 200 column part crossing 3000, the net change is
                            ' 1800000 − 600000 = 1200000.
                            area = area + asplitObjLen * CrossHeight

                            Dim poleOverObjsOrderPoleByElevation = OrderAreaGraphysByElevation(poleOverObjs)
                            If poleOverObjsOrderPoleByElevation IsNot Nothing AndAlso poleOverObjsOrderPoleByElevation.Count > 0 Then
                                For Each op In poleOverObjsOrderPoleByElevation
                                    Dim orderObjs As List(Of OverObjClass) = Nothing
                                    GetOrderObjParamWithoutRepeat(aobj, op, orderObjs)
                                    If orderObjs IsNot Nothing AndAlso orderObjs.Count > 0 Then
                                        For Each orderObj In orderObjs
                                            Dim crossDownHeight = 0
                                            ' crossDownHeight is declared without a type and
                                            ' starts as Integer 0, so the crossing height written
                                            ' by IsCross is held as an Integer.
                                            If IsCross(UpHeight1, DownHeight1, orderObj.upHeight, orderObj.downHeight, crossDownHeight) Then
                                                area = area - orderObj.obj.CalcLen * crossDownHeight
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Else
                            If CrossHeight < UpHeight1 - DownHeight1 Then
                                area = area + asplitObjLen * CrossHeight
                            Else
                                totalLen = totalLen + asplitObjLen
                                colPoleSubId.Add(aWall.Id.IntegerValue)
                            End If
                        End If
                    Next
                    ' This append runs whenever clipping produced pieces, even if every piece went
                    ' to area. Such a wall still masks later walls.
                    If PoleObj Is Nothing Then
                        ReDim PoleObj(0)
                    Else
                        ReDim Preserve PoleObj(UBound(PoleObj) + 1)
                    End If
                    PoleObj(UBound(PoleObj)) = bwObj
                    Dim overObj = New OverObjClass()
                    overObj.obj = bwObj
                    overObj.id = aWall.Id.IntegerValue
                    overObj.upHeight = bwUpHeight
                    overObj.downHeight = bwDownHeight
                    overObj.priority = 1
                    poleOverObjs.Add(overObj)
                    If Not col3DCheckId.Contains(aWall.Id.IntegerValue.ToString()) Then
                        col3DCheckId.Add(aWall.Id.IntegerValue, aWall.Id.IntegerValue.ToString())
                    End If
                End If
            End If
        Next
        CalcWallLen = totalLen
    End Function

    ''' <summary>
    ''' Measures crossing walls on the same level using outlines rebuilt from each wall's midline,
    ''' offset by half its type thickness. Any part of a piece lying inside an outline already in
    ''' PoleObj is removed from its length. The remaining lengths are summed, and each wall that
    ''' contributes is appended to PoleObj and recorded in colWall.
    ''' </summary>
    Private Function CalcWallLen(colCrossWall As Collection, wallElem As Element, cutobj As GraphicsBlock, ByRef PoleObj() As GraphicsBlock, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        Dim totalLen As Double = 0
        Dim wallElevationID As ElementId = Elevation.GetElementElevationID(m_doc, wallElem)
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Exit Function
        Dim UpHeight1 As Integer = 0
        Dim DownHeight1 As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, UpHeight1, DownHeight1)
        For Each aWall As Element In colCrossWall
            If aWall.Id.IntegerValue = wallElem.Id.IntegerValue Then Continue For
            If Elevation.GetElementElevationID(m_doc, aWall).IntegerValue <> wallElevationID.IntegerValue Then Continue For
            Dim bwUpHeight = 0
            Dim bwDownHeight = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, aWall, bwUpHeight, bwDownHeight)
            If IsCross(UpHeight1, DownHeight1, bwUpHeight, bwDownHeight) Then
                Dim objs() As GraphicsBlock = Nothing
                Dim bwAreaObj As GraphicsBlock = GetWallMidlineObj(aWall)
                If bwAreaObj Is Nothing Then Continue For
                Dim awPly = MemoryProperDataClass.GetWallPlyByType(m_doc, aWall)
                ' Half the type thickness is rounded by CInt before the outline is built. For
                ' example, a thickness of 240 gives an offset of 120 on each side of the midline.
                Dim bwObj As GraphicsBlock = GetAreaObj(bwAreaObj, CInt(awPly / 2))
                If bwObj Is Nothing OrElse bwObj.CalcArea <= 0 Then Continue For
                Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutobj, bwObj, objs)
                Dim len As Integer = 0
                If objs IsNot Nothing Then
                    For Each aobj In objs
                        Dim index As Integer = 0
                        Dim lenInout As Double = 0
                        If PoleObj IsNot Nothing Then
                            For index = 0 To UBound(PoleObj)
                                ' A piece that lies entirely inside an earlier outline ends the
                                ' scan early, and that piece is dropped.
                                If GraphicsMathLib.LayerObjectClass.IsFullContain(PoleObj(index), aobj) Then
                                    Exit For
                                Else
                                    Dim pointCol As New Collection
                                    ' For a partial overlap, LineArea collects end coordinates of
                                    ' the shared segment. Its length is accumulated as the portion
                                    ' of the piece to subtract.
                                    If GraphicsMathLib.ComponentMath.LineArea(aobj, PoleObj(index), pointCol) <> 0 Then
                                        lenInout = lenInout + MathClass.CalcDistance(pointCol(1), pointCol(2), pointCol(3), pointCol(4))
                                    End If
                                End If
                            Next
                            ' After a loop that runs to completion, index equals UBound + 1, which
                            ' is PoleObj.Length. A smaller index can only come from the Exit For
                            ' above, so that test identifies a fully contained piece.
                            If index < PoleObj.Length Then Continue For
                        End If

                        ' A piece whose overlapped parts add up to its full length or more
                        ' contributes nothing. For example, a 500 piece with 200 inside one column
                        ' and 100 inside another adds 200.
                        If aobj.CalcLen - lenInout <= 0 Then Continue For
                        len = len + (aobj.CalcLen - lenInout)
                    Next
                    ' The Integer total can round small remainders to zero. Such a wall is then
                    ' neither appended to PoleObj nor recorded.
                    If len = 0 Then Continue For
                    totalLen = totalLen + len
                    If PoleObj Is Nothing Then
                        ReDim PoleObj(0)
                    Else
                        ReDim Preserve PoleObj(UBound(PoleObj) + 1)
                    End If
                    PoleObj(UBound(PoleObj)) = bwObj
                    If Not QM3DCheckIdClass.colWall.Contains(aWall.Id.IntegerValue.ToString()) Then
                        QM3DCheckIdClass.colWall.Add(aWall.Id.IntegerValue, aWall.Id.IntegerValue.ToString())
                    End If
                End If
            End If
        Next
        CalcWallLen = totalLen
    End Function

End Class
