' Measures how a girder's calculation line overlaps the other girders that cross it, and turns
' those overlaps into length and area totals. It also includes a helper that extends a wall's
' centre line at its joined ends, and a test for whether a wall end point lies on a pole.
' CalcGriderSubParam1 makes two passes over the crossing girders. The first pass uses the girder
' line itself. The second pass uses copies of that line moved onto each side line. In both passes,
' overlaps wholly inside a pole are dropped, and every other overlap is sorted by height into
' relater, ruleRelater, bigger or CrossArea. ExtendWallMidLineGraphy calls IsEndPointOnPole to
' keep an end that sits on a pole in place, checking against the class-level colPole collection.
Imports Autodesk.Revit.DB
Imports CadLib.CommandClass
Imports CadLib.ContextMenuClass
Imports CadLib.CpopMenu
Imports CadLib.DimClass
Imports CadLib.Draw
Imports CadLib.ElementOperation
Imports CadLib.LayerOper
Imports CadLib.LayerStruct
Imports CadLib.PaletteOper
Imports CadLib.SystemVariables

Imports CadLib
Imports Autodesk.Revit.UI
Imports System.Windows
Imports Autodesk.Revit.DB.Events
Imports GraphicsMathLib
Imports CadLib.FormOper
Imports CadLib.LayerDic
Imports ComponentLib
Imports RevitGeometryLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib
Imports RevitCXConversionLib
Imports CadLib.RevitPreTreatmentFunClass
Imports ProjectXmlAndImge

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' relater is reset to zero here and then added to. bigger, ruleRelater and CrossArea are only
    ''' ever added to, so the caller must set their starting values. boardPly is ByVal and is
    ''' overwritten with 0 below, so the value passed in has no effect.
    ''' </summary>
    Private Sub CalcGriderSubParam1(ByVal colCrossGirder As Collection,
                               ByVal griderCal As CadLib.GraphicsBlock,
                                    ByVal girderElem As Element,
                                    ByVal girderSideLineGraphys() As CadLib.GraphicsBlock,
                               ByVal boardPly As Integer,
                               ByRef relater As Integer,
                                        ByRef bigger As Integer,
                                    ByRef ruleRelater As Double,
                               ByRef CrossArea As Double, ByVal Poleobjs() As CadLib.GraphicsBlock)
        ' If the crossing collection is Nothing or empty, the method returns without touching any
        ' ByRef output, not even relater.
        If Not colCrossGirder Is Nothing Then
            '计算该梁下的龙骨长度，不计算截面
            If colCrossGirder.Count = 0 Then

            Else
                '由梁创建的梁区域上边最小，下边最大

                relater = 0
                ' With boardPly forced to 0, the later "isVisible - boardPly" terms reduce to
                ' isVisible, and only positive isVisible values add area.
                boardPly = 0

                ' This collection is shared by every LineArea call below and cleared before each
                ' one. Its items 1 to 4 are read as x1, y1, x2, y2 of the common line.
                Dim colProperData As Collection = Nothing
                '获取基本板信息，板上表面高度，板下表面高度
                colProperData = New Collection
                Dim BaseY1 As Integer = 0, baseY2 As Integer = 0
                ' BaseY1 is the girder's own height value. Each crossing girder's matching value
                ' is compared against it to decide which total an overlap goes into.
                GetGriderHeight(m_doc, girderElem, BaseY1, baseY2, m_app)
                '获取板下表面绝对高度baseY1

                Dim baseAbsoY1 As Integer = 0, baseAbsoY2 As Integer = 0
                ' The first output goes into baseAbsoY2 and the second into baseAbsoY1. Together
                ' they are the vertical range passed to IsCross.
                GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, baseAbsoY2, baseAbsoY1)


                Dim boardAbsoY1 As Double = 0, boardAbsoY2 As Double = 0
                ' curEle is the class-level element whose absolute heights bound the girder's
                ' range.
                GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsoY2, boardAbsoY1)
                ' Leaving here keeps relater at the zero just assigned, and leaves the other
                ' totals unchanged.
                If boardAbsoY1 <= baseAbsoY2 Then Exit Sub
                ' This clamps the range to the element just below its second value. For example,
                ' boardAbsoY2 = 3000 and baseAbsoY1 = 3200 gives baseAbsoY1 = 2998.
                If boardAbsoY2 < baseAbsoY1 Then baseAbsoY1 = boardAbsoY2 - 2

                If Not colCrossGirder Is Nothing Then
                    Dim clildEle As Element
                    Dim isVisible As Integer
                    For Each clildEle In colCrossGirder
                        ' The girder itself may be in the crossing set, so it is skipped by
                        ' comparing Ids.
                        If clildEle.Id.IntegerValue <> girderElem.Id.IntegerValue Then
                            Dim junhengY1 As Integer = 0, junhengY2 As Integer = 0
                            GetQFAbsoluteUDHeight(m_doc, m_app, clildEle, junhengY2, junhengY1)
                            isVisible = 0
                            ' isVisible is reset to 0 before each IsCross call. Whatever IsCross
                            ' leaves in it is used below as a height, both in the level tests and
                            ' as the area multiplier.
                            If IsCross(baseAbsoY1, baseAbsoY2, junhengY1, junhengY2, isVisible) = True Then
                                colProperData.Clear()
                                Dim Ele_CalObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(clildEle)
                                '求得板区域与连梁区域重叠的公共线
                                Dim GirderAreaResult As Integer = 0
                                ' A positive result means the girder line and the crossing
                                ' girder's area share a common line, whose end points are now in
                                ' colProperData.
                                GirderAreaResult = ComponentMath.LineArea(griderCal, Ele_CalObj, colProperData)
                                If GirderAreaResult > 0 Then
                                    Dim eleLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, clildEle)

                                    Dim evaStratupPoint As New CadLib.PointDouble
                                    Dim evaEndpoint As New CadLib.PointDouble
                                    If Not eleLineGraphy Is Nothing Then eleLineGraphy.GetBegEndPoint(evaStratupPoint, evaEndpoint)
                                    '定义梁线，以梁的中心线计算
                                    Dim junhengY_2 As Integer = 0, junhengY_1 As Integer = 0

                                    GetGriderHeight(m_doc, clildEle, junhengY_1, junhengY_2, m_app)
                                    Dim girdStratupPoint As New CadLib.PointDouble
                                    Dim girdEndpoint As New CadLib.PointDouble
                                    If Not griderCal Is Nothing Then griderCal.GetBegEndPoint(girdStratupPoint, girdEndpoint)

                                    If GirderAreaResult > 0 Then
                                        Dim Ele_CalObjNew As CadLib.GraphicsBlock = Nothing
                                        ' The common line is rebuilt in the same shape as
                                        ' griderCal. A polyline gives a straight segment between
                                        ' the two points. An arc gives an arc on griderCal's
                                        ' circle, with centre and radius taken from its bounding
                                        ' rectangle. The arc's start and end angles come from the
                                        ' two points after CInt rounds them to whole units.
                                        If TypeOf griderCal Is CadLib.PolyLineBlock Then
                                            Ele_CalObjNew = LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(colProperData.Item(1), colProperData.Item(2)), New CadLib.PointDouble(colProperData.Item(3), colProperData.Item(4)))
                                        ElseIf TypeOf griderCal Is CadLib.ArcBlock Then
                                            Dim centralPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                                            Dim dblRadius As Double = ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                                            Dim angle1 As Double = ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(colProperData.Item(1)), CInt(colProperData.Item(2))), centralPt)
                                            Dim angle2 As Double = ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(colProperData.Item(3)), CInt(colProperData.Item(4))), centralPt)
                                            Ele_CalObjNew = LayerObjectClass.ConstructGraphy1(centralPt, dblRadius, angle1, angle2)
                                        End If


                                        '排除有墙阻隔的部分
                                        Dim PoleIndexer As Integer = 0
                                        Dim Distancer As Double = 0
                                        ' If any pole fully contains the common line, Exit For
                                        ' leaves PoleIndexer below Poleobjs.Length. If no pole
                                        ' does, the loop ends with PoleIndexer equal to Length.
                                        ' Distancer sums the lengths of partial pole overlaps.
                                        If Poleobjs IsNot Nothing Then
                                            For PoleIndexer = 0 To Poleobjs.Length - 1
                                                If LayerObjectClass.IsFullContain(Poleobjs(PoleIndexer), Ele_CalObjNew) = True Then Exit For
                                                Dim mColAreas As New Collection
                                                If (ComponentMath.LineArea(Ele_CalObjNew, Poleobjs(PoleIndexer), mColAreas) <> 0) Then
                                                    Distancer += CadLib.MathClass.CalcDistance(mColAreas.Item(1), mColAreas.Item(2), mColAreas.Item(3), mColAreas.Item(4))
                                                End If
                                            Next
                                            ' The For loop over poles has already ended, so
                                            ' Continue For here moves on to the next crossing
                                            ' girder and drops this overlap.
                                            If PoleIndexer < Poleobjs.Length Then Continue For
                                        End If
                                        ' Both values are Integer, so a difference under 0.01
                                        ' means the crossing girder has exactly the same height
                                        ' value as this girder. In that case the overlap counts as
                                        ' joined length, not area.
                                        If Math.Abs(BaseY1 - junhengY_1) < 0.01 Then
                                            Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))
                                            relater += lengthNew
                                            Dim isBiggerFlag As Boolean = False
                                            ' ruleRelater receives the same length only when
                                            ' IsBigger returns True for this girder against the
                                            ' crossing one.
                                            If IsBigger(girderElem, clildEle, isBiggerFlag) Then ruleRelater += lengthNew
                                            CrossArea += 0
                                        ElseIf System.Math.Abs(isVisible - BaseY1) < 0.1 Then
                                            Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))
                                            relater += lengthNew
                                            CrossArea += 0
                                        Else
                                            Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))
                                            relater += 0
                                            If isVisible <= boardPly Then
                                                CrossArea += (lengthNew * 0)
                                            Else
                                                CrossArea += (lengthNew * (isVisible - boardPly))
                                            End If
                                            ' bigger also collects the length when the crossing
                                            ' girder's height value is above this girder's.
                                            If BaseY1 < junhengY_1 Then bigger += lengthNew
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Second pass: each side line supplies a copy of the girder line moved onto it.
                ' Overlaps of that copy only feed CrossArea. girderSideLineGraphys must not be
                ' Nothing, but Nothing entries inside it are skipped.
                For Each lineInfo As CadLib.GraphicsBlock In girderSideLineGraphys
                    If lineInfo Is Nothing Then Continue For
                    Dim eleStratupPoint As New CadLib.PointDouble
                    Dim eleEndpoint As New CadLib.PointDouble
                    lineInfo.GetBegEndPoint(eleStratupPoint, eleEndpoint)

                    ' The girder line is moved by its distance to the side line, with the side
                    ' line's start point passed to GetMoveObj as the reference point.
                    Dim dblDistance As Double = GetTwoObjDist(lineInfo, griderCal)
                    '移动该edge线到梁上
                    Dim moveObj As CadLib.GraphicsBlock = LayerObjectClass.GetMoveObj(griderCal, dblDistance, eleStratupPoint)
                    ' A side line for which no moved copy can be built adds nothing.
                    If moveObj Is Nothing Then Continue For
                    Dim girdStratupPoint As New CadLib.PointDouble
                    Dim girdEndpoint As New CadLib.PointDouble
                    moveObj.GetBegEndPoint(girdStratupPoint, girdEndpoint)
                    If Not colCrossGirder Is Nothing Then
                        Dim clildEle As Element
                        Dim isVisible As Integer
                        For Each clildEle In colCrossGirder
                            If clildEle.Id.IntegerValue <> girderElem.Id.IntegerValue Then
                                Dim junhengY1 As Integer = 0, junhengY2 As Integer = 0
                                GetQFAbsoluteUDHeight(m_doc, m_app, clildEle, junhengY2, junhengY1)
                                isVisible = 0
                                If IsCross(baseAbsoY1, baseAbsoY2, junhengY1, junhengY2, isVisible) = True Then
                                    colProperData.Clear()
                                    Dim Ele_CalObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(clildEle)
                                    '求得板区域与连梁区域重叠的公共线
                                    Dim GirderAreaResult As Integer = 0
                                    GirderAreaResult = ComponentMath.LineArea(moveObj, Ele_CalObj, colProperData)
                                    If GirderAreaResult > 0 Then
                                        Dim eleLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, clildEle)

                                        Dim evaStratupPoint As New CadLib.PointDouble
                                        Dim evaEndpoint As New CadLib.PointDouble
                                        If Not eleLineGraphy Is Nothing Then eleLineGraphy.GetBegEndPoint(evaStratupPoint, evaEndpoint)
                                        '定义梁线，以梁的中心线计算
                                        Dim junhengY_2 As Integer = 0, junhengY_1 As Integer = 0

                                        GetGriderHeight(m_doc, clildEle, junhengY_1, junhengY_2, m_app)
                                        '如果区域线为梁边线，则不计入连梁上的龙骨长度
                                        If (ComponentMath.IsSamePoint(girdStratupPoint, evaStratupPoint) = False AndAlso ComponentMath.IsSamePoint(girdStratupPoint, evaEndpoint) = False AndAlso ComponentMath.IsSamePoint(girdEndpoint, evaStratupPoint) = False AndAlso ComponentMath.IsSamePoint(girdEndpoint, evaEndpoint) = False) OrElse BaseY1 < junhengY_1 Then
                                            If GirderAreaResult > 0 Then
                                                Dim Ele_CalObjNew As CadLib.GraphicsBlock = Nothing
                                                If TypeOf moveObj Is CadLib.PolyLineBlock Then
                                                    Ele_CalObjNew = LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(colProperData.Item(1), colProperData.Item(2)), New CadLib.PointDouble(colProperData.Item(3), colProperData.Item(4)))
                                                ElseIf TypeOf moveObj Is CadLib.ArcBlock Then
                                                    Dim centralPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(moveObj.DblMbr)
                                                    Dim dblRadius As Double = ComponentMath.GetRadiusByMbr(moveObj.DblMbr)
                                                    Dim angle1 As Double = ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(colProperData.Item(1)), CInt(colProperData.Item(2))), centralPt)
                                                    Dim angle2 As Double = ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(colProperData.Item(3)), CInt(colProperData.Item(4))), centralPt)
                                                    Ele_CalObjNew = LayerObjectClass.ConstructGraphy1(centralPt, dblRadius, angle1, angle2)
                                                End If

                                                Dim PoleIndexer As Integer = 0
                                                Dim Distancer As Double = 0
                                                If Poleobjs IsNot Nothing Then
                                                    For PoleIndexer = 0 To Poleobjs.Length - 1
                                                        If LayerObjectClass.IsFullContain(Poleobjs(PoleIndexer), Ele_CalObjNew) = True Then Exit For
                                                        Dim mColAreas As New Collection
                                                        If (ComponentMath.LineArea(Ele_CalObjNew, Poleobjs(PoleIndexer), mColAreas) <> 0) Then
                                                            Distancer += CadLib.MathClass.CalcDistance(mColAreas.Item(1), mColAreas.Item(2), mColAreas.Item(3), mColAreas.Item(4))
                                                        End If
                                                    Next
                                                    ' As in the first pass, this skips to the next
                                                    ' crossing girder when a pole fully contains the
                                                    ' common line.
                                                    If PoleIndexer < Poleobjs.Length Then Continue For
                                                End If
                                                ' In this pass, the same-level case and the case
                                                ' where isVisible is close to BaseY1 both add length
                                                ' times isVisible to CrossArea. For example, 2500 ×
                                                ' 300 adds 750000. relater, ruleRelater and bigger
                                                ' are not changed.
                                                If Math.Abs(BaseY1 - junhengY_1) < 0.01 Then
                                                    Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))

                                                    CrossArea += (lengthNew * isVisible)
                                                ElseIf System.Math.Abs(isVisible - BaseY1) < 0.1 Then
                                                    Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))

                                                    CrossArea += (lengthNew * isVisible)
                                                Else
                                                    ' The remaining case matches the first pass: area is
                                                    ' added only for isVisible above boardPly, and
                                                    ' bigger is not updated here.
                                                    Dim lengthNew As Integer = ComponentMath.CalcDistance(colProperData.Item(1), colProperData.Item(2), colProperData.Item(3), colProperData.Item(4))
                                                    relater += 0
                                                    If isVisible <= boardPly Then
                                                        CrossArea += (lengthNew * 0)
                                                    Else
                                                        CrossArea += (lengthNew * (isVisible - boardPly))
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns False, whatever elements are passed in.
    ''' </summary>
    Private Function IsHavaGirderDecorate(ByVal girderElem As Element, ByVal curElem As Element) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns a straight segment whose ends are the wall's location-curve ends, each pushed out by
    ''' half the thickness of a wall joined there. The input is returned unchanged when it is
    ''' Nothing, not a PolyLineBlock, or the wall has no location curve.
    ''' </summary>
    Private Function ExtendWallMidLineGraphy(ByVal wall As Element, ByVal wallmidLineObj As CadLib.GraphicsBlock, ByVal isExceptPtOnPole As Boolean) As CadLib.GraphicsBlock
        If wallmidLineObj Is Nothing Then
            Return wallmidLineObj
        ElseIf Not TypeOf wallmidLineObj Is CadLib.PolyLineBlock Then
            Return wallmidLineObj
        ElseIf Not TypeOf wall.Location Is LocationCurve Then
            Return wallmidLineObj
        Else
            Dim sp As XYZ = DirectCast(wall.Location, LocationCurve).Curve.GetEndPoint(0) '墙两端点
            Dim ep As XYZ = DirectCast(wall.Location, LocationCurve).Curve.GetEndPoint(1)
            ' ElementsAtJoin(0) and ElementsAtJoin(1) give the elements joined at the curve's
            ' start and end.
            Dim spElems As ElementArray = DirectCast(wall.Location, LocationCurve).ElementsAtJoin(0) '墙两端点连接的相关构件
            Dim epElems As ElementArray = DirectCast(wall.Location, LocationCurve).ElementsAtJoin(1)

            Dim colLinkedWalls As Collection = New Collection '连接的墙集合
            If spElems.Size > 0 Then '墙起始点
                For Each e As Element In spElems
                    '新增条件：不是T形墙
                    If e.Id.IntegerValue <> wall.Id.IntegerValue AndAlso IsQWall(e) = True AndAlso IsTWall(e) = False Then
                        colLinkedWalls.Add(e)
                    End If
                Next
            End If
            Dim colLinkedWall1s As Collection = New Collection '连接的墙集合
            If epElems.Size > 0 Then '墙终止点
                For Each e As Element In epElems
                    If e.Id.IntegerValue <> wall.Id.IntegerValue AndAlso IsQWall(e) = True AndAlso IsTWall(e) = False Then
                        colLinkedWall1s.Add(e)
                    End If
                Next
            End If
            ' Location-curve ends are converted to the PointDouble type so they can be compared
            ' with the centre-line end points.
            Dim pdStartPoint As CadLib.PointDouble = TransformGraphy.XYToPointDouble(sp) 'Revit点转cad点
            Dim pdEndPoint As CadLib.PointDouble = TransformGraphy.XYToPointDouble(ep)
            Dim sPd As New CadLib.PointDouble '墙中心线起始点
            Dim ePd As New CadLib.PointDouble '墙中心线终止点
            wallmidLineObj.GetBegEndPoint(sPd, ePd)
            Dim ptResultsp As New CadLib.PointDouble
            Dim ptResultep As New CadLib.PointDouble

            '墙线覆盖起始点
            If Not colLinkedWalls Is Nothing AndAlso colLinkedWalls.Count >= 1 Then
                ' Only the first qualifying wall is used; VB Collection indexes start at 1.
                Dim linkedWall As Element = colLinkedWalls(1) '连接的墙构件
                Dim linkedWallThick As Double = 0
                If TypeOf linkedWall Is Wall Then '连接的墙实体
                    ' Width is in feet, so multiplying by 304.8 gives millimetres. For example,
                    ' 0.5 ft gives 152.4, so the end is moved 76.2. A joined element that is not a
                    ' Wall leaves the thickness at 0, giving no extension.
                    linkedWallThick = DirectCast(linkedWall, Wall).Width * 304.8 '连接的墙厚度
                End If
                Dim angleRatian As Double = 0
                ' The angle is taken along the centre line, starting from whichever centre-line
                ' end matches the wall end. If neither end matches, the angle stays 0.
                If ComponentMath.IsSamePoint(sPd, pdStartPoint) = True Then
                    angleRatian = ComponentMath.GetLineAngle(sPd, ePd)
                ElseIf ComponentMath.IsSamePoint(ePd, pdStartPoint) = True Then
                    angleRatian = ComponentMath.GetLineAngle(ePd, sPd)
                End If
                ptResultsp = ComponentMath.GetExtendPt(pdStartPoint, angleRatian, linkedWallThick / 2) '延长梁墙线, 延长墙宽度一半
                ' When isExceptPtOnPole is set and the end lies on a pole from colPole, the
                ' original end point is kept.
                If isExceptPtOnPole AndAlso IsEndPointOnPole(colPole, wall, pdStartPoint) Then
                    ptResultsp = pdStartPoint
                End If
            End If
            If Not colLinkedWall1s Is Nothing AndAlso colLinkedWall1s.Count >= 1 Then
                Dim linkedWall As Element = colLinkedWall1s(1) '连接的墙构件
                Dim linkedWallThick As Double = 0
                If TypeOf linkedWall Is Wall Then '连接的墙实体
                    linkedWallThick = DirectCast(linkedWall, Wall).Width * 304.8 '连接的墙厚度
                End If
                Dim angleRatian As Double = 0
                If ComponentMath.IsSamePoint(sPd, pdEndPoint) = True Then
                    angleRatian = ComponentMath.GetLineAngle(sPd, ePd)
                ElseIf ComponentMath.IsSamePoint(ePd, pdEndPoint) = True Then
                    angleRatian = ComponentMath.GetLineAngle(ePd, sPd)
                End If
                ptResultep = ComponentMath.GetExtendPt(pdEndPoint, angleRatian, linkedWallThick / 2) '延长梁墙线
                If isExceptPtOnPole AndAlso IsEndPointOnPole(colPole, wall, pdEndPoint) Then
                    ptResultep = pdEndPoint
                End If
            End If
            ' An end with no joined wall is still unset, so the location-curve end is used
            ' instead. The earlier guards make the PolyLineBlock test true here.
            If TypeOf wallmidLineObj Is PolyLineBlock Then
                If ComponentMath.IsPtDblNothing(ptResultsp) = True Then ptResultsp = pdStartPoint
                If ComponentMath.IsPtDblNothing(ptResultep) = True Then ptResultep = pdEndPoint
                Return LayerObjectClass.ConstructGraphy(ptResultsp, ptResultep)
            Else
                Return wallmidLineObj
            End If
        End If
    End Function
    ''' <summary>
    ''' 墙端点是否在柱上
    ''' </summary>
    ''' <param name="colCrossPole"></param>
    ''' <param name="wall"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsEndPointOnPole(ByVal colCrossPole As Collection, ByVal wall As Element, ByVal pt As CadLib.PointDouble) As Boolean
        ' With no poles to test, no end point can be on one.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return False
        Else '判断端点是否柱内
            Dim wallAreaBottomHeight As Double = 0
            Dim wallAreaTopHeight As Double = 0
            ' The wall's absolute bottom and top heights bound which poles are considered.
            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallAreaBottomHeight, wallAreaTopHeight) '墙底标高  墙顶标高
            Dim poleAreaObj As CadLib.GraphicsBlock = Nothing
            Dim PoleBottomHeight_junheng As Double = 0
            Dim PoleTopHeight_junheng As Double = 0
            For Each clildEle As Element In colCrossPole
                Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, clildEle, PoleBottomHeight_junheng, PoleTopHeight_junheng)
                ' Assigning Double to Integer rounds the heights to whole units before the range
                ' test.
                Dim y1 As Integer = PoleBottomHeight_junheng
                Dim y2 As Integer = PoleTopHeight_junheng
                Dim CalY1 As Integer = wallAreaBottomHeight
                Dim CalY2 As Integer = wallAreaTopHeight
                Dim isVisible As Integer = 0
                ' Only poles whose vertical range overlaps the wall's range are checked in plan.
                If BaseGraphy.IsCross(y1, y2, CalY1, CalY2, isVisible) = True Then  '墙上、下限高与柱的上、下限交
                    Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, clildEle, poleAreaObj)
                    If Not poleAreaObj Is Nothing Then
                        ' The first pole whose area contains the point, or whose outline passes
                        ' through it, ends the search with True.
                        If LayerObjectClass.IsVisible(poleAreaObj, pt) = True OrElse OverlayClass.IsOnObjPath(poleAreaObj, pt) Then
                            Return True
                        End If
                    End If
                End If

            Next
            Return False
        End If
    End Function

End Class
