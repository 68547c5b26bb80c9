' Measures how much of the current element's plan outline is overlapped by crossing walls,
' columns, girders, lowered-slab girders and supplied JSJ records, and sums those areas into four
' ByRef totals. It clips each crossing element's plan shape against Me.CurGraphy, keeping only
' elements whose height range meets the current element's. Each clipped piece is wrapped in a
' CptLib.OverObjClass that carries an element id and top and bottom heights. Walls are gathered
' first because both girder passes test each girder against them. All pieces, plus any column
' records, go through GetOverObjWithoutRepeat; the resolved pieces are then filtered by height,
' assigned to a total by id and class name, and their ids are collected in col3DCheckId.
Imports Autodesk.Revit.DB
Imports CadLib
Imports NPOI
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel

Imports Autodesk.Revit.UI
Imports AdWindows
Imports CPTCalc.btFy13pd5uf4WC4h18

Imports GraphicsMathLib
Imports CadLib.GraphicsBlock
Imports ElevationLib
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.ApplicationServices
Partial Public Class MTJJYClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 求梁,T墙截面面积
    ''' </summary>
    ''' <param name="colCrossGirder">相交梁</param>
    ''' <param name="colCrossLGirder">相交降板截面梁</param>
    ''' <param name="colJSJParam">相交绞筋加密</param>
    ''' <param name="colCrossTWall">相交墙</param>
    ''' <param name="isDedGirder">梁部分是否扣板</param>
    ''' <param name="GirderArea">梁截面面积</param>
    ''' <param name="LGirderArea">降板梁截面面积</param>
    ''' <param name="TWallArea">墙截面面积</param>
    ''' <param name="JSJArea">绞筋加密面积</param>
    ''' <param name="GirderAndTWallObjParam">梁截面与墙截面相交搭接部分</param>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Sub CalcGirderAndTWallArea(ByVal colCrossGirder As Collection, ByVal colCrossLGirder As Collection, ByVal colCrossTWall As Collection,
                                      ByVal colJSJParam As Collection, ByVal isDedGirder As Boolean, ByVal objPoleParam As Collection,
                                      ByVal xs As Double, ByVal colEndCrossGirder As Collection, ByRef GirderArea As Double, ByRef LGirderArea As Double,
                                      ByRef TWallArea As Double, ByRef JSJArea As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        ' The outputs are zeroed first because the tally at the end only adds to them with +=, and
        ' every early Exit Sub must leave them at zero.
        GirderArea = 0  '经过计算后梁面积（底筋与墙筋相交面积）
        LGirderArea = 0  '经过计算后降板梁面积（底筋与墙筋相交面积）
        TWallArea = 0  '经过计算后墙面积（墙筋与梁底筋相交面积）
        JSJArea = 0
        ' With no walls, no girders and no JSJ records, the method returns with all totals at
        ' zero; a non-empty colCrossLGirder on its own doesn't stop this exit.
        If (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) And (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) _
            AndAlso (colJSJParam Is Nothing OrElse colJSJParam.Count = 0) Then
            Exit Sub
        End If
        ' Entries already in a caller-supplied GirderAndTWallObjParam are kept, and new pieces are
        ' appended after them.
        If GirderAndTWallObjParam Is Nothing Then GirderAndTWallObjParam = New Collection
        ' Each of the three lookup collections is keyed by the same string it holds, and all three
        ' are passed only to GetOverObjWithoutRepeat; the tally at the end compares class names
        ' against the same lookup strings.
        Dim colBottomBar As New Collection              '用于判断--底筋，梁箍筋等
        colBottomBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850))    '梁 
        colBottomBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334))    '梁
        colBottomBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860))    '梁
        Dim colApperTWall As New Collection             '用于判断--墙筋，梁箍筋等
        colApperTWall.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468))       '墙 
        colApperTWall.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478))       '墙

        Dim collRerucedBar As New Collection            '钢筋扣减
        collRerucedBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206))    '板筋
        collRerucedBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780))    '柱
        collRerucedBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788))    '柱
        collRerucedBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798))    '暗柱
        collRerucedBar.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6806), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6806))    '构造柱

        '计算梁的截面面积                                              
        Dim indentParam As New CptLib.OverObjClass
        ' The current element's bounding box in its owner view gives its vertical extent; Revit
        ' reports lengths in feet, so multiplying by 304.8 gives millimetres, e.g. Max.Z 10 gives
        ' uHeight 3048.
        Dim eleBox As BoundingBoxXYZ = Me.curEle.BoundingBox(PubModule.m_doc.GetElement(Me.curEle.OwnerViewId))
        Dim uHeight As Double = eleBox.Max.Z * 304.8
        Dim dHeight As Double = eleBox.Min.Z * 304.8
        ' indentParam describes the current element itself and is the reference record handed to
        ' overlap resolution.
        indentParam.obj = Me.CurGraphy
        indentParam.id = Me.curEle.Id.IntegerValue
        indentParam.upHeight = uHeight
        indentParam.downHeight = dHeight
        ' colObj collects every candidate overlap piece for resolution, while colWallObj keeps
        ' each qualifying wall's band, midline and thickness for the girder-in-wall test.
        Dim colObj As New Collection
        Dim colWallObj As New Collection
        '计算相交墙的面积
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0 Then
            For Each ess As Element In colCrossTWall
                If TypeOf ess Is Wall Then
                    Dim ubeamp As Integer = 0
                    Dim dbeamp As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, ess, ubeamp, dbeamp)
                    ' The wall top is raised by 5 before the height test, and the raised value is
                    ' also stored on each piece, so the height filter at the end sees it too.
                    ubeamp = ubeamp + 5
                    ' IsCross compares the current element's height range with the wall's, and
                    ' walls that fail it contribute nothing.
                    If Me.IsCross(uHeight, dHeight, ubeamp, dbeamp, 0) Then
                        Dim ObjWall As GraphicsBlock = Me.GetWallGraphy(ess)
                        Dim lineobj As GraphicsBlock = GetWallMidlineObj(ess)
                        Dim PerPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, ess)
                        ' The midline is extended by GetExtendWallLocation, which also receives
                        ' all of colCrossTWall. GetAreaObj then rebuilds the band from that
                        ' midline and half the wall thickness, and this band replaces the
                        ' GetWallGraphy result.
                        lineobj = Me.GetExtendWallLocation(lineobj, ess, colCrossTWall)
                        ObjWall = Me.GetAreaObj(lineobj, PerPly / 2)
                        If Not ObjWall Is Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(Me.CurGraphy, ObjWall) Then
                            ' A wall is remembered only when its band overlaps CurGraphy; the
                            ' girder passes later use its band, midline and thickness to decide
                            ' whether a girder lies within it.
                            Dim objLineWall As New WallLineAndArea
                            objLineWall.AreaObj = ObjWall
                            objLineWall.lineObj = lineobj
                            objLineWall.ply = PerPly
                            colWallObj.Add(objLineWall)
                            Dim pResGraphy As CadLib.UnionBlock() = Nothing
                            ' GetOverGraphy returns the intersection pieces in pResGraphy; when
                            ' the result is Nothing or empty, GoTo LoopEnd moves on to the next
                            ' element.
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ObjWall, pResGraphy)
                            If pResGraphy Is Nothing OrElse pResGraphy.Length = 0 Then
                                GoTo LoopEnd
                            End If
                            For Each res In pResGraphy
                                ' Each piece is tagged with the wall id and heights, and the same
                                ' object goes into colObj for resolution and into
                                ' GirderAndTWallObjParam for the caller.
                                Dim colParam As New CptLib.OverObjClass
                                colParam.obj = res
                                colParam.id = ess.Id.IntegerValue
                                colParam.upHeight = ubeamp
                                colParam.downHeight = dbeamp
                                colObj.Add(colParam)
                                GirderAndTWallObjParam.Add(colParam)
                            Next
                        End If
                    End If
                Else '计算墙相交柱的截面面积
                    ' Anything in colCrossTWall that isn't a Wall is handled as a column. Its
                    ' heights come from GetPoleAbsoluteUDHeight with no +5 added, and its outline
                    ' comes from GetComponentAreaGraphy, falling back to GetUpGraphy; with
                    ' neither, the element is skipped.
                    Dim ubeamp As Integer = 0
                    Dim dbeamp As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ess, ubeamp, dbeamp)       '梁，柱找出上下最高点
                    If Me.IsCross(uHeight, dHeight, ubeamp, dbeamp, 0) Then
                        Dim ObjLines As GraphicsBlock = Nothing
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ess, ObjLines)
                        If ObjLines Is Nothing Then
                            ObjLines = Me.GetUpGraphy(PubModule.m_doc, PubModule.m_app, ess)
                        End If
                        If ObjLines Is Nothing Then GoTo LoopEnd
                        Dim pResGraphy As CadLib.UnionBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ObjLines, pResGraphy)
                        If pResGraphy Is Nothing OrElse pResGraphy.Length = 0 Then
                            GoTo LoopEnd
                        End If
                        For Each res In pResGraphy
                            Dim colParam As New CptLib.OverObjClass
                            colParam.obj = res
                            colParam.id = ess.Id.IntegerValue
                            colParam.upHeight = ubeamp
                            colParam.downHeight = dbeamp
                            colObj.Add(colParam)
                            GirderAndTWallObjParam.Add(colParam)
                        Next
                    End If
                End If
LoopEnd:
            Next
        End If
        Dim objGriderArea As CadLib.GraphicsBlock
        '计算相交梁的截面面积
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each eGirder As Element In colCrossGirder
                Dim ubeamp As Integer = 0
                Dim dbeamp As Integer = 0
                Dim iswallcrossing As Boolean       '是否与墙相交
                ' GetQFAbsoluteUDHeight receives the bottom before the top, the reverse of the
                ' wall and column calls; swapping them would invert the range given to IsCross and
                ' stored on the pieces.
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, eGirder, dbeamp, ubeamp)      '梁，柱找出上下最高点
                ubeamp = ubeamp + 5
                If Me.IsCross(uHeight, dHeight, ubeamp, dbeamp, 0) Then
                    ' Girders that IsSlantedBoardSubstractGirder rejects for this element and xs
                    ' are skipped before any geometry is built.
                    If Not IsSlantedBoardSubstractGirder(curEle, xs, eGirder) Then
                        Continue For
                    End If
                    objGriderArea = Nothing
                    ' colEndCrossGirder is a keyed Collection. When it has an entry under this
                    ' girder's id string, that entry and the girder's line graphic go to
                    ' ConstructExtensionGirderAreaObj; other girders get their area from
                    ' ConstructGirderAreaObj alone, and a Nothing area skips the girder.
                    If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(eGirder.Id.IntegerValue) Then
                        Dim objCurGir As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                        objGriderArea = BaseGraphy.ConstructExtensionGirderAreaObj(eGirder, objCurGir, colEndCrossGirder.Item(CStr(eGirder.Id.IntegerValue)), Nothing)
                    Else
                        '找到梁的线并扩展后相及计算梁的截面面积，顺便再取得梁的宽度
                        objGriderArea = BaseGraphy.ConstructGirderAreaObj(eGirder)
                    End If
                    If objGriderArea Is Nothing Then Continue For
                    iswallcrossing = False
                    ' A girder counts as crossing a wall when its area overlaps a remembered wall
                    ' band and IsAnGirder accepts that wall's midline and thickness with the
                    ' girder's line and height. The first match ends the search via GoTo eerr;
                    ' with no remembered walls, the flag stays False.
                    If colWallObj.Count <> 0 Then
                        Dim girHeight As Double = 0
                        Dim girthickness As Double = 0 '构件厚度
                        Dim objCurGir As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, eGirder, girthickness, girHeight, PubModule.m_app)
                        For Each gL As WallLineAndArea In colWallObj
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gL.AreaObj, objGriderArea) AndAlso Me.IsAnGirder(gL.lineObj, gL.ply, objCurGir, girHeight) Then
                                iswallcrossing = True
                                GoTo eerr
                            End If
                        Next
                    End If
eerr:
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(Me.CurGraphy, objGriderArea) Then
                        ' For a girder that crosses a wall, its pieces enter colObj with id 0,
                        ' which the tally adds straight to GirderArea without a class-name lookup.
                        ' When isDedGirder is True, a separate record carrying the real girder id
                        ' is returned in GirderAndTWallObjParam.
                        If iswallcrossing Then
                            Dim pResGraphyG1 As CadLib.UnionBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, objGriderArea, pResGraphyG1)
                            If pResGraphyG1 Is Nothing OrElse pResGraphyG1.Length = 0 Then
                                GoTo LoopEnd1
                            End If
                            For Each res In pResGraphyG1
                                Dim colParam As New CptLib.OverObjClass
                                colParam.obj = res
                                colParam.id = 0
                                colParam.upHeight = ubeamp
                                colParam.downHeight = dbeamp
                                colObj.Add(colParam)
                                If isDedGirder Then
                                    Dim colParam1 As New CptLib.OverObjClass
                                    colParam1.obj = res
                                    colParam1.id = eGirder.Id.IntegerValue
                                    colParam1.upHeight = ubeamp
                                    colParam1.downHeight = dbeamp
                                    GirderAndTWallObjParam.Add(colParam1)
                                End If
                            Next
                        Else
                            ' Otherwise the pieces keep the girder id in colObj, so their total is
                            ' decided by the girder's class name in the tally; the same object is
                            ' returned to the caller only when isDedGirder is True.
                            Dim pResGraphyG1 As CadLib.UnionBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, objGriderArea, pResGraphyG1)
                            If pResGraphyG1 Is Nothing OrElse pResGraphyG1.Length = 0 Then
                                GoTo LoopEnd1
                            End If
                            For Each res In pResGraphyG1
                                Dim colParam As New CptLib.OverObjClass
                                colParam.obj = res
                                colParam.id = eGirder.Id.IntegerValue
                                colParam.upHeight = ubeamp
                                colParam.downHeight = dbeamp
                                colObj.Add(colParam)
                                If isDedGirder Then
                                    GirderAndTWallObjParam.Add(colParam)
                                End If
                            Next
                        End If
                    End If
                Else
                    Continue For
                End If
LoopEnd1:
            Next
        End If
        '计算相交降板梁的截面面积
        If Not colCrossLGirder Is Nothing AndAlso colCrossLGirder.Count <> 0 Then
            ' Lowered-slab girders go through the same steps as the girder pass above, including
            ' the wall test against colWallObj and the id 0 rule; which total they reach is
            ' decided only in the tally.
            For Each eGirder As Element In colCrossLGirder
                Dim ubeamp As Integer = 0
                Dim dbeamp As Integer = 0
                Dim iswallcrossing As Boolean       '是否与墙相交
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, eGirder, dbeamp, ubeamp)      '梁，柱找出上下最高点
                ubeamp = ubeamp + 5
                If Me.IsCross(uHeight, dHeight, ubeamp, dbeamp, 0) Then
                    If Not IsSlantedBoardSubstractGirder(curEle, xs, eGirder) Then
                        Continue For
                    End If
                    objGriderArea = Nothing
                    If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(eGirder.Id.IntegerValue) Then
                        Dim objCurGir As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                        objGriderArea = BaseGraphy.ConstructExtensionGirderAreaObj(eGirder, objCurGir, colEndCrossGirder.Item(CStr(eGirder.Id.IntegerValue)), Nothing)
                    Else
                        '找到梁的线并扩展后相及计算梁的截面面积，顺便再取得梁的宽度
                        objGriderArea = BaseGraphy.ConstructGirderAreaObj(eGirder)
                    End If
                    If objGriderArea Is Nothing Then Continue For
                    iswallcrossing = False
                    If colWallObj.Count <> 0 Then
                        Dim girHeight As Double = 0
                        Dim girthickness As Double = 0 '构件厚度
                        Dim objCurGir As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, eGirder, girthickness, girHeight, PubModule.m_app)
                        For Each gL As WallLineAndArea In colWallObj
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(gL.AreaObj, objGriderArea) AndAlso Me.IsAnGirder(gL.lineObj, gL.ply, objCurGir, girHeight) Then
                                iswallcrossing = True
                                GoTo eerr2
                            End If
                        Next
                    End If
eerr2:
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(Me.CurGraphy, objGriderArea) Then
                        If iswallcrossing Then
                            Dim pResGraphyG1 As CadLib.UnionBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, objGriderArea, pResGraphyG1)
                            If pResGraphyG1 Is Nothing OrElse pResGraphyG1.Length = 0 Then
                                GoTo LoopEnd2
                            End If
                            For Each res In pResGraphyG1
                                Dim colParam As New CptLib.OverObjClass
                                colParam.obj = res
                                colParam.id = 0
                                colParam.upHeight = ubeamp
                                colParam.downHeight = dbeamp
                                colObj.Add(colParam)
                                If isDedGirder Then
                                    Dim colParam1 As New CptLib.OverObjClass
                                    colParam1.obj = res
                                    colParam1.id = eGirder.Id.IntegerValue
                                    colParam1.upHeight = ubeamp
                                    colParam1.downHeight = dbeamp
                                    GirderAndTWallObjParam.Add(colParam1)
                                End If
                            Next
                        Else
                            Dim pResGraphyG1 As CadLib.UnionBlock() = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, objGriderArea, pResGraphyG1)
                            If pResGraphyG1 Is Nothing OrElse pResGraphyG1.Length = 0 Then
                                GoTo LoopEnd2
                            End If
                            For Each res In pResGraphyG1
                                Dim colParam As New CptLib.OverObjClass
                                colParam.obj = res
                                colParam.id = eGirder.Id.IntegerValue
                                colParam.upHeight = ubeamp
                                colParam.downHeight = dbeamp
                                colObj.Add(colParam)
                                If isDedGirder Then
                                    GirderAndTWallObjParam.Add(colParam)
                                End If
                            Next
                        End If
                    End If
                Else
                    Continue For
                End If
LoopEnd2:
            Next
        End If
        ' JSJ records are treated as already computed pieces and are added unchanged to both
        ' colObj and GirderAndTWallObjParam.
        If Not colJSJParam Is Nothing AndAlso colJSJParam.Count > 0 Then
            For Each eRec As CptLib.OverObjClass In colJSJParam
                colObj.Add(eRec)
                GirderAndTWallObjParam.Add(eRec)
            Next
        End If
        ' When nothing crossed, the method ends with zero totals. Column records are appended only
        ' after this check, so they alone never start the overlap resolution.
        If colObj.Count = 0 Then
            Exit Sub
        End If
        If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
            ' Column records take part in overlap resolution but are not returned in
            ' GirderAndTWallObjParam.
            For Each objpole As CptLib.OverObjClass In objPoleParam
                colObj.Add(objpole)
            Next
        End If
        Dim collOver As Collection = Nothing
        ' GetOverObjWithoutRepeat receives the current element's record, the three lookup
        ' collections and every candidate piece, and fills collOver with the pieces the tally
        ' below sums.
        Me.GetOverObjWithoutRepeat(indentParam, colBottomBar, collRerucedBar, colApperTWall, Nothing, Nothing, colObj, collOver)        '取得重叠部分与物件
        If Not collOver Is Nothing AndAlso collOver.Count > 0 Then
            For i As Integer = 1 To collOver.Count
                Dim oneOver As CptLib.OverObjClass = collOver.Item(i)
                If IsDBNull(oneOver.id) Then Continue For
                ' A piece is counted only when the current element's bottom lies within its height
                ' range, with tolerance 0.00001. With dHeight 3000, a piece spanning 2900 to 3005
                ' is counted, while one starting at 3010 or ending at 2990 is skipped.
                If (oneOver.downHeight - dHeight) > 0.00001 Then Continue For
                If (dHeight - oneOver.upHeight) > 0.00001 Then Continue For
                ' Id 0 marks girder pieces that crossed a wall, so their area goes straight to
                ' GirderArea.
                If oneOver.id = 0 Then
                    GirderArea += oneOver.obj.CalcArea
                Else
                    ' Other pieces look up their element's component class name, and the same
                    ' element is fetched again to test for SlabEdge.
                    Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(oneOver.id)), PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    ' A SlabEdge with a non-empty class name is skipped. With an empty name it
                    ' adds to no total, but its id is still recorded below.
                    If TypeOf (PubModule.m_doc.GetElement(New ElementId(oneOver.id))) Is SlabEdge Then '板洞
                        If name <> "" Then Continue For
                    ElseIf name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206) OrElse name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780) OrElse name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788) Then
                        '板筋, 柱筋 , 暗柱筋
                        GirderArea += oneOver.obj.CalcArea
                    ElseIf name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798) Then '降板梁
                        LGirderArea += oneOver.obj.CalcArea
                    ElseIf name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468) OrElse name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478) Then
                        ' Names equal to the two entries of colApperTWall add to TWallArea. A name
                        ' that matches none of the compared lookups adds nothing, yet its id is
                        ' still recorded.
                        TWallArea += oneOver.obj.CalcArea
                    ElseIf name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2164) Then
                        JSJArea += oneOver.obj.CalcArea
                    End If
                    ' The Contains check keeps each id once, because Collection.Add throws on a
                    ' duplicate key and several pieces can share one element id.
                    If Not col3DCheckId.Contains(oneOver.id.ToString) Then
                        col3DCheckId.Add(oneOver.id, oneOver.id.ToString)
                    End If
                End If
            Next
        End If
    End Sub
End Class
