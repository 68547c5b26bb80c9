' Works out wall geometry for wall calculations in three ways: it lengthens a wall's location line
' across the walls it meets, it builds band outlines ply wide on each side of a line or arc, and
' it reads a wall's side face into closed curve loops. Plan work is done on CADLib GraphicsBlock
' objects, while Revit curves, faces and levels are read straight from the wall element. The
' factor 304.8 converts between Revit feet and millimetres. Several methods take the document and
' application from PubModule.m_doc and PubModule.m_app instead of their parameters, so those must
' be set before any call.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports CADLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath



''' <summary>
''' Declares no fields. Shared methods get their state from their arguments and PubModule. The
''' private instance helpers call each other: GetWallGraphy goes through GetWallMidlineObj and
''' GetLocationGraphy to GetDEdgeFromInstanceLocatioin, then hands the result to GetAreaObj.
''' </summary>
Public Class WallBase

#Region "生成墙面延伸到的起终点定位线几何形体"
    ''' <summary>
    ''' Returns the location line with either end lengthened through the widest crossing wall met
    ''' there, or lineGraphy itself when no end moves. Crossing walls are first sorted into start
    ''' and end candidates. A parallel wall whose band holds an end bars that end. A candidate end
    ''' is then pinned by a column, moved to the far end of the probe clipped against the widest
    ''' candidate's band, or moved by GetWallExtendLength. Arc lines, walls without a location curve
    ''' and an empty crossing set return the input unchanged.
    ''' </summary>
    Public Shared Function ConstructWallExtensionLocationGraphy(ByVal wall As Autodesk.Revit.DB.Element, ByVal lineGraphy As CADLib.GraphicsBlock, ByVal colCrossWall As Collection, poleObjs() As CADLib.GraphicsBlock) As CADLib.GraphicsBlock
        '如果有延伸体中的一个端点遇到了墙的定位线也停止延伸
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            ' With nothing to test against, the very object passed in is returned.
            Return lineGraphy
        End If

        ' Arc location lines are never lengthened; only straight lines reach the clipping below.
        If TypeOf lineGraphy Is CADLib.ArcBlock Then '参照Line
            Return lineGraphy
        End If

        ' A wall placed by a point rather than a curve keeps its line.
        If Not TypeOf wall.Location Is Autodesk.Revit.DB.LocationCurve Then
            Return lineGraphy
        End If

        Dim wallStartPoint As New CADLib.PointDouble
        Dim wallEndPoint As New CADLib.PointDouble
        ' The extension is measured from the ends of lineGraphy, not from the Revit location
        ' curve, so the caller's line sets both base points.
        lineGraphy.GetBegEndPoint(wallStartPoint, wallEndPoint)

        '墙厚
        Dim ply As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)
        ' These absolute heights are used only for the storey overlap test with each crossing
        ' wall.
        Dim lowerHeight As Integer = 0
        Dim upperHeight As Integer = 0
        '取绝对标高
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, lowerHeight, upperHeight)
        '墙面Obj
        Dim wallObj As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(lineGraphy, ply / 2)
        ' Each flag starts True and turns False only when a parallel crossing wall covers that
        ' end; nothing turns it back to True.
        Dim isCrossByStartPline As Boolean = True '起点处是否可以延伸
        Dim isCrossByEndPline As Boolean = True '终点处是否可以延伸
        ' The candidate lists for each end. Each pass adds a crossing wall to at most one of them,
        ' and a list is emptied after the loop if its flag was cleared.
        Dim startCrossWallColl As New ElementArray() '与延伸线段起点相交的墙体集合
        Dim endCrossWallColl As New ElementArray() '与延伸线段终点相交的墙体集合

        ' The flags and both candidate lists carry over from one crossing wall to the next, so the
        ' order of colCrossWall can decide which walls get recorded before an end is barred.
        For Each eachObj As Autodesk.Revit.DB.Element In colCrossWall '相交的墙
            ' Ids are compared as integers, so the wall itself is skipped if the crossing set
            ' contains it.
            If eachObj.Id.IntegerValue = wall.Id.IntegerValue Then '当前墙忽略
                Continue For
            End If
            '如果已经找到了，立即返回
            If Not isCrossByStartPline AndAlso Not isCrossByEndPline Then
                Return lineGraphy
            End If
            Dim eachObjBottomHeight As Integer = 0
            Dim eachObjTopHeight As Integer = 0
            '取绝对标高
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, eachObj, eachObjBottomHeight, eachObjTopHeight)
            '相交的墙与当前墙的标高范围有重叠
            If BaseGraphy.IsCross(lowerHeight, upperHeight, eachObjBottomHeight, eachObjTopHeight) = True Then
                '墙厚
                Dim eachObjPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, eachObj)
                Dim eachObjLineGraphy As CADLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eachObj)
                ' The crossing wall's band, eachObjPly/2 on each side of its location line. Every
                ' point test below is made against this band or its pieces.
                Dim eachObjLineObj As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(eachObjLineGraphy, eachObjPly / 2)
                Dim eachObjP1 As New CADLib.PointDouble
                Dim eachObjP2 As New CADLib.PointDouble
                eachObjLineGraphy.GetBegEndPoint(eachObjP1, eachObjP2)

                '平行既有相交的，也有不相交的
                If LayerObjectClass.IsParallelObj(lineGraphy, eachObjLineGraphy) Then '判断相交墙的定位线是否与墙面定位线平行
                    '是一一平行墙（如一面墙平行于其他的一面墙，并且重叠） 
                    '如果相交墙长度方向的一个端点在待处理墙定位线上，表示相交了，应该忽略这一段延伸
                    If LayerObjectClass.IsVisible(eachObjLineObj, wallStartPoint) OrElse OverlayClass.IsOnObjPath(eachObjLineObj, wallStartPoint) Then
                        isCrossByStartPline = False
                    ElseIf LayerObjectClass.IsVisible(eachObjLineObj, wallEndPoint) OrElse OverlayClass.IsOnObjPath(eachObjLineObj, wallEndPoint) Then
                        isCrossByEndPline = False
                    End If
                Else
                    '不是一一平行墙（有门窗洞）
                    Dim eachObjLineObjs As GraphicsBlock() = CptCalc.CalcTransform.TransAreaobjToLineObj(eachObjLineObj)
                    ' The skip test runs only when the two bands do not overlap according to
                    ' IsOverGraphy1 and one end point lies on the crossing band's outline.
                    If OverlayClass.IsOverGraphy1(wallObj, eachObjLineObj) = False Then
                        If OverlayClass.IsOnObjPath(eachObjLineObj, wallStartPoint) OrElse OverlayClass.IsOnObjPath(eachObjLineObj, wallEndPoint) Then
                            ' sameLineGraphy takes the first outline piece that holds either end
                            ' point. Straight pieces are tested with IsOnLine against their two
                            ' ends and arc pieces with IsOnArc. If that piece runs parallel to the
                            ' crossing wall's line, the wall is passed over.
                            Dim sameLineGraphy As GraphicsBlock = Nothing
                            For Each eachGraphyObj As GraphicsBlock In eachObjLineObjs
                                If TypeOf eachGraphyObj Is CADLib.PolyLineBlock Then
                                    '起始终点一定有一个点位于这个邻接墙的门边墙线上
                                    Dim segementStartPoint As New CADLib.PointDouble
                                    Dim segementEndPoint As New CADLib.PointDouble
                                    eachGraphyObj.GetBegEndPoint(segementStartPoint, segementEndPoint)
                                    If IsOnLine(wallStartPoint, segementStartPoint, segementEndPoint) OrElse IsOnLine(wallEndPoint, segementStartPoint, segementEndPoint) Then
                                        sameLineGraphy = eachGraphyObj
                                        Exit For
                                    End If
                                ElseIf TypeOf eachGraphyObj Is CADLib.ArcBlock Then
                                    '起始终点一定有一个点位于这个邻接墙的门边墙线上
                                    Dim segementArc As GraphicsBlock = eachGraphyObj
                                    If IsOnArc(wallStartPoint, segementArc) OrElse IsOnArc(wallEndPoint, segementArc) Then
                                        sameLineGraphy = eachGraphyObj
                                        Exit For
                                    End If
                                End If
                            Next
                            '相交墙的门窗洞是与墙面定位线在同一条直线上就跳过
                            If Not sameLineGraphy Is Nothing AndAlso LayerObjectClass.IsParallelObj(sameLineGraphy, eachObjLineGraphy) Then Continue For
                        End If
                    End If
                    ' lineIsIn stays True only if every outline piece parallel to the crossing
                    ' wall's location line lies over wallObj. A single such piece outside wallObj
                    ' makes the wall a candidate.
                    Dim lineIsIn As Boolean = True
                    For Each eachGraphyObj As GraphicsBlock In eachObjLineObjs
                        '门的边墙线是不是在wallObj内   
                        If LayerObjectClass.IsParallelObj(eachGraphyObj, eachObjLineGraphy) AndAlso Not OverlayClass.IsLineOverAreaGraphy(eachGraphyObj, wallObj) Then
                            lineIsIn = False
                            Exit For
                        End If
                    Next
                    ' An end on the crossing band's outline wins over an end inside it, and the
                    ' start is tried before the end in each test. When the matching end is barred,
                    ' the wall is dropped; it is not passed on to the other end.
                    If lineIsIn = False Then
                        '在首端
                        If OverlayClass.IsOnObjPath(eachObjLineObj, wallStartPoint) Then
                            If isCrossByStartPline = True Then
                                startCrossWallColl.Append(eachObj)
                            End If
                        ElseIf OverlayClass.IsOnObjPath(eachObjLineObj, wallEndPoint) Then
                            If isCrossByEndPline = True Then
                                endCrossWallColl.Append(eachObj)
                            End If
                        ElseIf LayerObjectClass.IsVisible(eachObjLineObj, wallStartPoint) Then
                            If isCrossByStartPline = True Then
                                startCrossWallColl.Append(eachObj)
                            End If
                        ElseIf LayerObjectClass.IsVisible(eachObjLineObj, wallEndPoint) Then
                            If isCrossByEndPline = True Then
                                endCrossWallColl.Append(eachObj)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' A wall may have been added to a list before a later parallel wall barred that end, so
        ' the lists are emptied here rather than trusting the checks made during the loop.
        If isCrossByStartPline = False Then
            startCrossWallColl.Clear()
        End If

        If isCrossByEndPline = False Then
            endCrossWallColl.Clear()
        End If

        '没有需要特殊延伸的情况
        If startCrossWallColl.Size = 0 AndAlso endCrossWallColl.Size = 0 Then
            Return lineGraphy
        End If

        ' The branches below fill these points. Later steps test them with IsPtDblNothing to see
        ' whether an earlier step has already chosen a value.
        Dim extendStartPoint As New CADLib.PointDouble
        Dim extendEndPoint As New CADLib.PointDouble

        '处理起点
        If startCrossWallColl.Size > 0 Then
            ' A column in poleObjs that holds or touches the start point pins the start in place,
            ' so no extension is made on that side.
            If Not poleObjs Is Nothing AndAlso poleObjs.Length > 0 Then
                For Each eachObj As GraphicsBlock In poleObjs
                    '柱子的中线在墙的定位线上
                    If LayerObjectClass.IsVisible(eachObj, wallStartPoint) OrElse OverlayClass.IsOnObjPath(eachObj, wallStartPoint) Then
                        extendStartPoint = wallStartPoint
                        Exit For
                    End If
                Next
            End If
            '找到与墙面重叠的墙中宽度最大的
            If IsPtDblNothing(extendStartPoint) Then
                '找相交墙中宽度最大的一个
                Dim maxwidthWallStart As Element = Nothing
                ' Starting at Integer.MinValue lets the first candidate win the first comparison.
                ' Because the test is strict, the earliest of several walls with equal ply is
                ' kept.
                Dim maxPlyStart As Integer = Integer.MinValue
                For Each sameLineElement As Autodesk.Revit.DB.Element In startCrossWallColl
                    '墙厚
                    Dim eachObjPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, sameLineElement)
                    If maxPlyStart < eachObjPly Then
                        maxPlyStart = eachObjPly
                        maxwidthWallStart = sameLineElement
                    End If
                Next
                If maxwidthWallStart Is Nothing Then
                    extendStartPoint = wallStartPoint
                Else
                    '使用的角度一定是墙面定位线的延伸方向
                    Dim rad As Double = GetLineAngle(wallEndPoint, wallStartPoint)
                    ' Lineend is the far point GetExtendPt gives for wallEndPoint, wallStartPoint
                    ' and 3000. The segment from wallEndPoint to Lineend is the probe clipped
                    ' against the widest wall's band.
                    Dim Lineend As CADLib.PointDouble = GetExtendPt(wallEndPoint, wallStartPoint, 3000)
                    Dim Extendlen As Double = 0
                    If Not IsPtDblNothing(Lineend) Then '加这个是为了LayerObjectClass.ConstructGraphy(wallEndPoint, Lineend)不能出错
                        Dim SegementObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(wallEndPoint, Lineend)
                        If Not SegementObj Is Nothing Then
                            ' TemObj is the widest candidate's band, built like wallObj with half
                            ' that wall's ply.
                            Dim TemObj As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, maxwidthWallStart), maxPlyStart / 2)
                            '线在墙内，过滤出墙内所有直线
                            Dim lineColl() As GraphicsBlock = Nothing
                            ' lineColl receives the probe pieces that lie over TemObj. Only the
                            ' first piece is used.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, SegementObj, TemObj, lineColl)
                            If lineColl Is Nothing Then
                                ' Clipping gave nothing, so the distance falls back to the one
                                ' measured from the widest wall's outer edge.
                                Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallStart, maxPlyStart, wallObj, wallStartPoint)
                            Else
                                Dim TMpobj As GraphicsBlock = lineColl(0)
                                If TMpobj Is Nothing Then
                                    Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallStart, maxPlyStart, wallObj, wallStartPoint)
                                Else
                                    Dim LinestartPt As New CADLib.PointDouble
                                    Dim LineEndPt As CADLib.PointDouble = New CADLib.PointDouble
                                    TMpobj.GetBegEndPoint(LinestartPt, LineEndPt)
                                    ' In the first clipped piece, the end inside wallObj or equal
                                    ' to wallStartPoint is the near end, and the other end becomes
                                    ' the new start; otherwise the piece's own start is used.
                                    ' Example: a piece from (0,0) to (0,240) with (0,0) at the
                                    ' wall start gives a new start of (0,240).
                                    If LayerObjectClass.IsVisible(wallObj, LinestartPt) OrElse IsSamePoint(LinestartPt, wallStartPoint) Then
                                        extendStartPoint = LineEndPt
                                    Else
                                        extendStartPoint = LinestartPt
                                    End If
                                End If
                            End If
                        Else
                            Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallStart, maxPlyStart, wallObj, wallStartPoint)
                        End If
                    Else
                        Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallStart, maxPlyStart, wallObj, wallStartPoint)
                    End If
                    ' Reached only when clipping set no point. A length of 0 keeps the start as it
                    ' is; any other length moves it Extendlen along rad from wallStartPoint.
                    If IsPtDblNothing(extendStartPoint) Then
                        If Extendlen = 0 Then
                            extendStartPoint = wallStartPoint
                        Else
                            extendStartPoint = GetExtendPt(wallStartPoint, rad, Extendlen)
                        End If
                    End If
                End If
            End If
        Else
            ' The start has no candidates and stays where it was.
            extendStartPoint = wallStartPoint
        End If


        '处理终点
        If endCrossWallColl.Size > 0 Then
            ' A column holding or touching the end point pins the end in place.
            If Not poleObjs Is Nothing AndAlso poleObjs.Length > 0 Then
                For Each eachObj As GraphicsBlock In poleObjs
                    '柱子的中线在墙的定位线上
                    If LayerObjectClass.IsVisible(eachObj, wallEndPoint) OrElse OverlayClass.IsOnObjPath(eachObj, wallEndPoint) Then
                        extendEndPoint = wallEndPoint
                        Exit For
                    End If
                Next
            End If
            '找到与墙面重叠的墙中宽度最大的
            If IsPtDblNothing(extendEndPoint) Then
                '找相交墙中宽度最大的一个
                Dim maxwidthWallEnd As Element = Nothing
                ' The same strict maximum search as for the start, so ties keep the earliest
                ' candidate.
                Dim maxPlyEnd As Integer = Integer.MinValue
                For Each sameLineElement As Autodesk.Revit.DB.Element In endCrossWallColl
                    '墙厚
                    Dim eachObjPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, sameLineElement)
                    If maxPlyEnd < eachObjPly Then
                        maxPlyEnd = eachObjPly
                        maxwidthWallEnd = sameLineElement
                    End If
                Next
                If maxwidthWallEnd Is Nothing Then
                    extendEndPoint = wallEndPoint
                Else
                    ' Here the angle and the probe run from the start point through the end point,
                    ' the reverse of the start side.
                    Dim rad As Double = GetLineAngle(wallStartPoint, wallEndPoint)
                    Dim Lineend As CADLib.PointDouble = GetExtendPt(wallStartPoint, wallEndPoint, 3000)
                    Dim Extendlen As Double = 0
                    If Not IsPtDblNothing(Lineend) Then '加这个是为了LayerObjectClass.ConstructGraphy(wallStartPoint, Lineend)不能出错
                        Dim SegementObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(wallStartPoint, Lineend)
                        If Not SegementObj Is Nothing Then
                            ' The band of the widest end candidate, half its ply on each side of
                            ' its line.
                            Dim TemObj As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, maxwidthWallEnd), maxPlyEnd / 2)
                            '线在墙内，过滤出墙内所有直线
                            Dim lineColl() As GraphicsBlock = Nothing
                            ' Only the first piece of the clipped probe is used, as on the start
                            ' side.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, SegementObj, TemObj, lineColl)
                            If lineColl Is Nothing Then
                                Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallEnd, maxPlyEnd, wallObj, wallEndPoint)
                            Else
                                Dim TMpobj As GraphicsBlock = lineColl(0)
                                If TMpobj Is Nothing Then
                                    Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallEnd, maxPlyEnd, wallObj, wallEndPoint)
                                Else
                                    Dim endPtStartPt As New CADLib.PointDouble
                                    Dim endPtEndPt As New CADLib.PointDouble
                                    TMpobj.GetBegEndPoint(endPtStartPt, endPtEndPt)
                                    ' The same near/far rule as for the start: the piece end
                                    ' inside wallObj or equal to wallEndPoint is kept back, and
                                    ' the other end becomes the new end point.
                                    If LayerObjectClass.IsVisible(wallObj, endPtStartPt) OrElse IsSamePoint(endPtStartPt, wallEndPoint) Then
                                        extendEndPoint = endPtEndPt
                                    Else
                                        extendEndPoint = endPtStartPt
                                    End If
                                End If
                            End If
                        Else
                            Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallEnd, maxPlyEnd, wallObj, wallEndPoint)
                        End If
                    Else
                        Extendlen = CptCalc.WallBase.GetWallExtendLength(maxwidthWallEnd, maxPlyEnd, wallObj, wallEndPoint)
                    End If
                    ' A zero length leaves the end unchanged; otherwise the end moves Extendlen
                    ' along rad.
                    If IsPtDblNothing(extendEndPoint) Then
                        If Extendlen = 0 Then
                            extendEndPoint = wallEndPoint
                        Else
                            extendEndPoint = GetExtendPt(wallEndPoint, rad, Extendlen)
                        End If
                    End If
                End If
            End If
        Else
            ' The end has no candidates and keeps its position.
            extendEndPoint = wallEndPoint
        End If

        ' The result is built by ConstructGraphy from the two chosen points even when only one end
        ' moved. An end that did not move equals the original end of lineGraphy.
        Return LayerObjectClass.ConstructGraphy(extendStartPoint, extendEndPoint)

    End Function
#End Region

    ''' <summary>
    ''' Returns the distance from extendPt to the edge of maxWidthWall's band that runs parallel to
    ''' that wall's location line and is not over curAreaGraphy, that is, the side away from the
    ''' current wall. If several pieces match, the last one wins; with no match the result is 0,
    ''' which the caller reads as no extension. Example: extendPt on the crossing wall's location
    ''' line with maxWidth 240 gives a band 120 on each side, so the distance is taken to an edge
    ''' 120 away.
    ''' </summary>
    Public Shared Function GetWallExtendLength(ByVal maxWidthWall As Autodesk.Revit.DB.Element, ByVal maxWidth As Double, ByVal curAreaGraphy As CADLib.GraphicsBlock, ByVal extendPt As CADLib.PointDouble) As Double
        Dim length As Double = 0
        Dim LineObj As CADLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, maxWidthWall)
        ' The band uses maxWidth/2, the same half-width the caller used for TemObj, so both work
        ' on the same outline.
        Dim col As Collection = CptCalc.BaseGraphy.TransAreaobjToLineObj(CptCalc.BaseGraphy.GetAreaObj(LineObj, maxWidth / 2))
        For Each lineItem As GraphicsBlock In col
            '不在house内 平行 有可能是边墙的中线
            If Not OverlayClass.IsLineOverAreaGraphy(lineItem, curAreaGraphy) AndAlso LayerObjectClass.IsParallelObj(lineItem, LineObj) Then
                Dim lineStartPt As New CADLib.PointDouble
                Dim lineEndPt As New CADLib.PointDouble
                lineItem.GetBegEndPoint(lineStartPt, lineEndPt)
                '延伸长度
                length = GetPtToLine(lineStartPt, lineEndPt, extendPt)
            End If
        Next
        Return length
    End Function

    ''' <summary>
    ''' Reads the wall's location line, absolute heights and width, then walks the intersecting
    ''' walls whose height ranges overlap and whose rounded millimetre width equals this wall's.
    ''' With no intersecting walls the location line is returned unchanged.
    ''' </summary>
    Public Shared Function GetExtendWallMiddleLine(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal wall As Autodesk.Revit.DB.Element) As GraphicsBlock
        Dim midLineObj As CADLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, wall)
        Dim lowerHeight As Integer = 0
        Dim upperHeight As Integer = 0
        '取绝对标高
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, lowerHeight, upperHeight)

        Dim startPt As New CADLib.PointDouble
        Dim endPt As New CADLib.PointDouble
        midLineObj.GetBegEndPoint(startPt, endPt)

        '定位线的厚度
        Dim plyWidth As Integer = CType(wall, Wall).Width * 304.8

        ' Intersecting elements are limited to the Wall type and the OST_Walls category. This call
        ' passes PubModule.m_app, while the component lookups in the loop use the app parameter.
        Dim crossCol As List(Of Autodesk.Revit.DB.Element) = Intersect.GetIntersectElement(doc, PubModule.m_app, wall, GetType(Wall), BuiltInCategory.OST_Walls)
        If crossCol Is Nothing OrElse crossCol.Count = 0 Then
            Return midLineObj
        End If

        For Each eachObj As Autodesk.Revit.DB.Element In crossCol
            Dim eachObjBottomHeight As Integer = 0
            Dim eachObjTopHeight As Integer = 0
            '取绝对标高
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, eachObj, eachObjBottomHeight, eachObjTopHeight)
            '相交的墙与当前墙的标高范围有重叠
            If BaseGraphy.IsCross(lowerHeight, upperHeight, eachObjBottomHeight, eachObjTopHeight) = True Then
                Dim eachObjPlyWidth As Integer = CType(eachObj, Wall).Width * 304.8
                '厚度相同（按照墙边样式一面墙显示的）
                If Math.Abs(plyWidth - eachObjPlyWidth) = 0 Then
                    Dim eachObjMidLineObj As CADLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, eachObj)
                    Dim eachObjP1 As New CADLib.PointDouble
                    Dim eachObjP2 As New CADLib.PointDouble
                    eachObjMidLineObj.GetBegEndPoint(eachObjP1, eachObjP2)

                End If
            End If
        Next


        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the shifted location curve from GetDEdgeFromInstanceLocatioin as a GraphicsBlock,
    ''' filled ByRef by GetGraphyByObjCol. The Boolean from GetLocationGraphy is not checked.
    ''' </summary>
    Private Function GetWallMidlineObj(ByVal elem As Autodesk.Revit.DB.Element) As CADLib.GraphicsBlock
        Dim LineObj As CADLib.GraphicsBlock = Nothing
        GetLocationGraphy(PubModule.m_doc, PubModule.m_app, elem, LineObj)
        Return LineObj
    End Function


    ''' <summary>
    ''' Builds a band ply/2 on each side of the shifted line. ply is a Double while GetAreaObj takes
    ''' an Integer, so the half is rounded on the call: 245/2 = 122.5 becomes 122 under VB's
    ''' round-half-to-even.
    ''' </summary>
    Private Function GetWallGraphy(ByVal elem As Autodesk.Revit.DB.Element) As CADLib.GraphicsBlock
        Dim LineObj As CADLib.GraphicsBlock = GetWallMidlineObj(elem)
        Dim ply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, elem)
        Return GetAreaObj(LineObj, ply / 2)
    End Function

    ''' <summary>
    ''' Always returns True. The curve collection is turned into Obj by
    ''' Graphics2D.GetGraphyByObjCol.
    ''' </summary>
    Private Function GetLocationGraphy(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Autodesk.Revit.DB.Element, ByRef Obj As CADLib.GraphicsBlock) As Boolean
        '获取墙体定位线的几何形体
        Graphics2DLib.Graphics2D.GetGraphyByObjCol(GetDEdgeFromInstanceLocatioin(doc, app, elm), Obj)
        Return True
    End Function

    ''' <summary>
    ''' Builds a one-item collection holding the wall's location curve moved sideways: along
    ''' Orientation for a straight wall, and radially for an arc wall. Returns Nothing when the wall
    ''' has no location or its curve is neither a Line nor an Arc.
    ''' </summary>
    Private Function GetDEdgeFromInstanceLocatioin(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Autodesk.Revit.DB.Element) As Collection
        '从墙几何定位线生成几何形体
        Dim col As New Collection

        '墙面的法线方向向量
        Dim vecNormalLine As Autodesk.Revit.DB.XYZ = CType(elm, Wall).Orientation

        '根据厚度计算偏移距离
        Dim plyUpZ As Double = 0
        Dim plyDnZ As Double = 0
        ' The two values filled ByRef here set both the size of the shift and its side.
        ElevationLib.MemoryProperDataClass.GetWallUDSurfacePly(doc, elm, plyUpZ, plyDnZ)
        ' Example: values of 240 and 40 differ by 200, half of that is 100 mm, and dividing by
        ' 304.8 gives about 0.328 ft in Revit units.
        Dim plyNum As Double = Math.Abs(plyUpZ - plyDnZ) / 2 / 304.8 '向两端偏移0.5个墙宽
        ' ddHeight1 only chooses the side. A positive value moves the curve against Orientation;
        ' zero or negative moves it along Orientation. When the two values are equal, plyNum is 0
        ' and the curve does not move.
        Dim ddHeight1 As Double = plyUpZ - plyDnZ

        If Not elm.Location Is Nothing Then
            Dim locationCurve As Autodesk.Revit.DB.Curve = TryCast(elm.Location, Autodesk.Revit.DB.LocationCurve).Curve
            '常规墙体
            If TypeOf locationCurve Is Autodesk.Revit.DB.Line Then
                '直线墙Line
                Dim locationLineP1_x As Double = locationCurve.GetEndPoint(0).X
                Dim locationLineP1_y As Double = locationCurve.GetEndPoint(0).Y
                Dim locationLineP1_z As Double = locationCurve.GetEndPoint(0).Z
                Dim locationLineP2_x As Double = locationCurve.GetEndPoint(1).X
                Dim locationLineP2_y As Double = locationCurve.GetEndPoint(1).Y
                Dim locationLineP2_z As Double = locationCurve.GetEndPoint(1).Z
                If ddHeight1 > 0 Then
                    Dim wallOffsetP1 As New Autodesk.Revit.DB.XYZ(locationLineP1_x - plyNum * vecNormalLine.X, locationLineP1_y - plyNum * vecNormalLine.Y, locationLineP1_z - plyNum * vecNormalLine.Z)
                    Dim wallOffsetP2 As New Autodesk.Revit.DB.XYZ(locationLineP2_x - plyNum * vecNormalLine.X, locationLineP2_y - plyNum * vecNormalLine.Y, locationLineP2_z - plyNum * vecNormalLine.Z)

                    '生成偏移后的直线
                    Dim lineOffsetWall As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(wallOffsetP1, wallOffsetP2)
                    col.Add(lineOffsetWall)
                Else
                    Dim wallOffsetP1 As New Autodesk.Revit.DB.XYZ(locationLineP1_x + plyNum * vecNormalLine.X, locationLineP1_y + plyNum * vecNormalLine.Y, locationLineP1_z + plyNum * vecNormalLine.Z)
                    Dim wallOffsetP2 As New Autodesk.Revit.DB.XYZ(locationLineP2_x + plyNum * vecNormalLine.X, locationLineP2_y + plyNum * vecNormalLine.Y, locationLineP2_z + plyNum * vecNormalLine.Z)

                    '生成偏移后的直线
                    Dim lineOffsetWall As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(wallOffsetP1, wallOffsetP2)
                    col.Add(lineOffsetWall)
                End If
                Return col
            ElseIf TypeOf locationCurve Is Autodesk.Revit.DB.Arc Then
                '弧形墙Arc
                Dim locationArcP1_x As Double = locationCurve.GetEndPoint(0).X
                Dim locationArcP1_y As Double = locationCurve.GetEndPoint(0).Y
                Dim locationArcP1_z As Double = locationCurve.GetEndPoint(0).Z
                Dim locationArcP2_x As Double = locationCurve.GetEndPoint(1).X
                Dim locationArcP2_y As Double = locationCurve.GetEndPoint(1).Y
                Dim locationArcP2_z As Double = locationCurve.GetEndPoint(1).Z
                ' The arc's midpoint is the through point for Arc.Create, so it lies
                ' strictly between the two ends.
                Dim locationArcP3_x As Double = locationCurve.Evaluate(0.5, True).X
                Dim locationArcP3_y As Double = locationCurve.Evaluate(0.5, True).Y
                Dim locationArcP3_z As Double = locationCurve.Evaluate(0.5, True).Z
                ' Each point moves along its own radial direction, pointing the same way as the
                ' wall's Orientation at the midpoint, so the offset arc stays concentric.
                Dim arcCenter As Autodesk.Revit.DB.XYZ = CType(locationCurve, Autodesk.Revit.DB.Arc).Center
                ' radialSign is -1 when Orientation points toward the centre at the midpoint,
                ' which turns every radial vector inward. The Z part is left out, so only the plan
                ' direction counts.
                Dim radialSign As Double = If(vecNormalLine.DotProduct(New Autodesk.Revit.DB.XYZ(locationArcP3_x - arcCenter.X, locationArcP3_y - arcCenter.Y, 0)) < 0, -1.0, 1.0)
                ' Each radial vector is normalised and has Z = 0, so plyNum alone sets the shift
                ' distance and the shifted points keep their elevations.
                Dim vecN1 As Autodesk.Revit.DB.XYZ = (New Autodesk.Revit.DB.XYZ(locationArcP1_x - arcCenter.X, locationArcP1_y - arcCenter.Y, 0)).Normalize() * radialSign
                Dim vecN2 As Autodesk.Revit.DB.XYZ = (New Autodesk.Revit.DB.XYZ(locationArcP2_x - arcCenter.X, locationArcP2_y - arcCenter.Y, 0)).Normalize() * radialSign
                Dim vecN3 As Autodesk.Revit.DB.XYZ = (New Autodesk.Revit.DB.XYZ(locationArcP3_x - arcCenter.X, locationArcP3_y - arcCenter.Y, 0)).Normalize() * radialSign

                ' When radialSign is 1, subtracting shrinks the radius by plyNum and adding grows
                ' it. Example: radius 10 ft with plyNum 0.328 ft gives 9.672 or 10.328 ft.
                If ddHeight1 > 0 Then
                    Dim wallOffsetP1 As New Autodesk.Revit.DB.XYZ(locationArcP1_x - plyNum * vecN1.X, locationArcP1_y - plyNum * vecN1.Y, locationArcP1_z - plyNum * vecN1.Z)
                    Dim wallOffsetP2 As New Autodesk.Revit.DB.XYZ(locationArcP2_x - plyNum * vecN2.X, locationArcP2_y - plyNum * vecN2.Y, locationArcP2_z - plyNum * vecN2.Z)
                    Dim wallOffsetP3 As New Autodesk.Revit.DB.XYZ(locationArcP3_x - plyNum * vecN3.X, locationArcP3_y - plyNum * vecN3.Y, locationArcP3_z - plyNum * vecN3.Z)

                    '生成偏移后的弧形
                    Dim arcOffsetWall As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(wallOffsetP1, wallOffsetP2, wallOffsetP3)
                    col.Add(arcOffsetWall)

                Else
                    Dim wallOffsetP1 As New Autodesk.Revit.DB.XYZ(locationArcP1_x + plyNum * vecN1.X, locationArcP1_y + plyNum * vecN1.Y, locationArcP1_z + plyNum * vecN1.Z)
                    Dim wallOffsetP2 As New Autodesk.Revit.DB.XYZ(locationArcP2_x + plyNum * vecN2.X, locationArcP2_y + plyNum * vecN2.Y, locationArcP2_z + plyNum * vecN2.Z)
                    Dim wallOffsetP3 As New Autodesk.Revit.DB.XYZ(locationArcP3_x + plyNum * vecN3.X, locationArcP3_y + plyNum * vecN3.Y, locationArcP3_z + plyNum * vecN3.Z)

                    '生成偏移后的弧形
                    Dim arcOffsetWall As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(wallOffsetP1, wallOffsetP2, wallOffsetP3)
                    col.Add(arcOffsetWall)
                End If
                Return col
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns a closed outline ply on each side of LineObj: a five-point polygon for a
    ''' PolyLineBlock, or two radial caps with two concentric arcs for an ArcBlock. Returns Nothing
    ''' for a null or any other block.
    ''' </summary>
    Public Function GetAreaObj(ByVal LineObj As CADLib.GraphicsBlock, ByVal ply As Integer) As CADLib.GraphicsBlock
        '侧墙用
        Dim AreaObj As CADLib.GraphicsBlock
        If LineObj Is Nothing Then
            AreaObj = Nothing
        ElseIf TypeOf LineObj Is CADLib.PolyLineBlock Then
            Dim p1 As New CADLib.PointDouble
            Dim p2 As New CADLib.PointDouble
            LineObj.GetBegEndPoint(p1, p2)
            Dim LineP1(1) As CADLib.PointDouble
            Dim LineP2(1) As CADLib.PointDouble
            LineP1(0) = p1
            LineP1(1) = p2
            LineP2(0) = p1
            LineP2(1) = p2
            ' MoveByCross shifts one pair of end points by +ply and the other by -ply. The polygon
            ' then runs from the first pair's start to the second pair's start, then to the second
            ' pair's end and the first pair's end.
            MoveByCross(LineP1(0), LineP1(1), ply)
            MoveByCross(LineP2(0), LineP2(1), -ply)
            Dim PolyPt(4) As CADLib.PointDouble
            PolyPt(0) = LineP1(0)
            PolyPt(1) = LineP2(0)
            PolyPt(2) = LineP2(1)
            PolyPt(3) = LineP1(1)
            ' Repeating the first point closes the ring, which is why PolyPt(4) declares five
            ' slots.
            PolyPt(4) = PolyPt(0)
            AreaObj = LayerObjectClass.ConstructGraphy(PolyPt)
        ElseIf TypeOf LineObj Is CADLib.ArcBlock Then
            Dim LineObjArr(1) As CADLib.PolyLineBlock
            Dim LineArcArr(1) As CADLib.ArcBlock
            '算圆心坐标
            Dim OriginPt As CADLib.PointDouble = GetOriginPtByMbr(LineObj.DblMbr)
            ' Centre and radius both come from the arc's bounding rectangle DblMbr.
            Dim Radius As Double = GetRadiusByMbr(LineObj.DblMbr)
            ' Each angle is mirrored as 360 minus its value and the two are swapped, so the start
            ' stays below the end. Example: StartAng 30 and EndAng 90 give StartRad 270 and EndRad
            ' 330.
            Dim StartRad As Double = 360 - CType(LineObj, CADLib.ArcBlock).EndAng
            Dim EndRad As Double = 360 - CType(LineObj, CADLib.ArcBlock).StartAng
            '计算/生成直线
            Dim LineStartPt As CADLib.PointDouble = GetExtendPt(OriginPt, StartRad, Radius + ply)
            Dim LineEndPt As CADLib.PointDouble = GetExtendPt(OriginPt, StartRad, Radius - ply)
            LineObjArr(0) = LayerObjectClass.ConstructGraphy(LineStartPt, LineEndPt) '生成外直线
            LineStartPt = GetExtendPt(OriginPt, EndRad, Radius + ply)
            LineEndPt = GetExtendPt(OriginPt, EndRad, Radius - ply)
            LineObjArr(1) = LayerObjectClass.ConstructGraphy(LineStartPt, LineEndPt) '生成内直线
            '生成Arc
            LineArcArr(0) = LayerObjectClass.ConstructGraphy1(OriginPt, Radius + ply, StartRad, EndRad)
            LineArcArr(1) = LayerObjectClass.ConstructGraphy1(OriginPt, Radius - ply, StartRad, EndRad)
            AreaObj = LayerObjectClass.ConstructGraphy(LineObjArr, LineArcArr)
        Else
            AreaObj = Nothing
        End If
        Return AreaObj
    End Function

    ''' <summary>
    ''' 获取墙顶面和底面闭合的边界曲线
    ''' </summary>
    ''' <param name="wall">墙（必须三维）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDDWallSideEdgeArray(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, wall As Autodesk.Revit.DB.Wall, ByRef offset As XYZ) As CurveArrArray
        Dim edgeArrArr As New EdgeArrayArray '墙侧面形成的环

        Dim looparr As New CurveArrArray  '墙侧面形成的闭合环  (顶部标高在最前)
        Dim opt As Options = app.Create.NewGeometryOptions
        opt.ComputeReferences = True
        ' ComputeReferences is switched on for the geometry. Each Solid found is read, and the
        ' location curve type of the wall decides which of its faces are used.
        Dim geoIterator As IEnumerator = wall.Geometry(opt).GetEnumerator()
        While geoIterator.MoveNext()
            Dim geoSolid As Solid = TryCast(geoIterator.Current, Solid)
            If Not geoSolid Is Nothing Then
                Dim faceIterator As FaceArrayIterator = geoSolid.Faces.ForwardIterator
                ' Straight wall: only the first face of each solid is read, and only if it is
                ' planar; all of its loops are collected.
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Line) Then
                    faceIterator.MoveNext()
                    Dim planface As PlanarFace = TryCast(faceIterator.Current, PlanarFace)
                    If Not planface Is Nothing Then
                        ' For a 0.656 ft wall whose face normal is (0,1,0), offset becomes (0,
                        ' -0.328, 0). The normal is sampled at UV (0.5, 0.5). An arc wall leaves
                        ' the caller's value as it was passed in.
                        offset = -wall.Width * planface.ComputeNormal(New UV(0.5, 0.5)) / 2
                        Dim edgeIterator As EdgeArrayArrayIterator = planface.EdgeLoops.ForwardIterator
                        While edgeIterator.MoveNext()
                            Dim edgeArr As EdgeArray = TryCast(edgeIterator.Current, EdgeArray)
                            If Not edgeArr Is Nothing Then
                                edgeArrArr.Append(edgeArr)
                            End If
                        End While
                    End If
                ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Arc) Then
                    ' Arc wall: every face is iterated, but only the first CylindricalFace
                    ' contributes its loops.
                    Dim isFound As Boolean = False
                    While faceIterator.MoveNext()
                        If Not isFound Then
                            Dim cylinFace As CylindricalFace = TryCast(faceIterator.Current, CylindricalFace)
                            If Not cylinFace Is Nothing Then
                                Dim EdgeIterator As Autodesk.Revit.DB.EdgeArrayArrayIterator = cylinFace.EdgeLoops.ForwardIterator
                                While EdgeIterator.MoveNext()
                                    Dim eachArr As Autodesk.Revit.DB.EdgeArray = TryCast(EdgeIterator.Current, Autodesk.Revit.DB.EdgeArray)
                                    If Not eachArr Is Nothing Then edgeArrArr.Append(eachArr)
                                End While
                                isFound = True
                            End If
                        End If
                    End While
                End If
            End If
        End While
        Dim wallSideHeight As Double
        Dim ddLv, FdLv As Level
        Dim ddOffset, fdOffset As Double
        ddLv = Nothing : FdLv = Nothing
        ddOffset = 0 : fdOffset = 0
        RevitLib.RevitClass.GetWallHeightParameter(doc, wall, ddLv, FdLv, ddOffset, fdOffset)
        ' The side height in Revit feet is the FdLv elevation plus fdOffset minus the ddLv
        ' elevation plus ddOffset. Both levels must come back from GetWallHeightParameter as
        ' objects, because their Elevation is read directly.
        wallSideHeight = FdLv.Elevation + fdOffset - (ddLv.Elevation + ddOffset)

        ' Only the first loop whose tallest edge equals wallSideHeight within double_equals moves
        ' to index 0. Later matches and all other loops are appended in the order found. Example:
        ' for a 10 ft wall, a loop with 10 ft vertical edges goes first and a loop whose edges
        ' rise 7 ft follows. If no loop matches, index 0 is simply the first loop found.
        Dim isSearchDD As Boolean = False
        For Each edgeArr As EdgeArray In edgeArrArr
            Dim looparrade As New CurveArray
            If Not isSearchDD Then
                ':-------------
                '计算各边的边长,并找到最大边长
                Dim graph1 As Double = 0.0#
                For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                    Dim graph As Double = 0.0#
                    graph = Math.Abs(edge.AsCurve.GetEndPoint(0).Z - edge.AsCurve.GetEndPoint(1).Z)
                    graph1 = Math.Max(graph1, graph)
                Next
                If double_equals(graph1, wallSideHeight) Then
                    isSearchDD = True
                    For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                        looparrade.Append(edge.AsCurve)
                    Next
                    looparr.Insert(looparrade, 0)
                    Continue For
                End If

            End If

            For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                looparrade.Append(edge.AsCurve)
            Next
            looparr.Append(looparrade)
        Next

        '墙侧面闭合环也一样,完善从定位线到侧边线
        ':------------------
        Dim idxArr As New List(Of Integer)
        ' A front loop of four curves or fewer gets no extra loops. The work below runs only when
        ' that loop has more edges, such as an outline with a notch.
        If looparr.Item(0).Size > 4 Then
            ' Edges with both ends within 0.001 of EndPtZ are recorded by their position in the
            ' front loop. ProjectElevation is used here, while the height above used Elevation.
            Dim EndPtZ As Double = FdLv.ProjectElevation + fdOffset
            Dim idx As Integer = 0
            For Each CE As Autodesk.Revit.DB.Curve In looparr.Item(0)
                If double_equals(CE.GetEndPoint(0).Z, EndPtZ) AndAlso double_equals(CE.GetEndPoint(1).Z, EndPtZ) Then
                    idxArr.Add(idx)
                End If
                idx += 1
            Next
            ' With fewer than two such edges there is no pair to close between.
            If idxArr.Count < 2 Then
                Return looparr
            End If
            For k As Integer = 0 To idxArr.Count - 1
                '取得k到k+1的弧长(当k+1超过范围时,自动到第一个,之间包含几个点?)
                Dim p As Integer
                Dim KP As Integer = k + 1
                If KP = idxArr.Count Then
                    KP = 0
                    ' In the wrap case p counts on past the end of the loop to the first index,
                    ' and copying wraps round. Example: 8 edges with matches at 1 and 5: the
                    ' pair (1,5) gives p = 4 and copies edges 2–4. The pair (5,1) gives p = 8 - 5
                    ' + 1 = 4 and copies edges 6, 7 and 0.
                    p = looparr.Item(0).Size - idxArr.Item(k) + idxArr.Item(0)
                Else
                    p = idxArr.Item(KP) - idxArr.Item(k)
                End If
                ' A gap of 3 or more leaves at least two curves between the pair to copy; a
                ' smaller gap adds no loop.
                If p >= 3 Then
                    Dim P1 As XYZ = looparr.Item(0).Item(idxArr.Item(k)).GetEndPoint(0) 'X,Z,Y
                    Dim P2 As XYZ = looparr.Item(0).Item(idxArr.Item(k)).GetEndPoint(1) 'X1,Z1,Y1
                    Dim P3 As XYZ = looparr.Item(0).Item(idxArr.Item(KP)).GetEndPoint(0) 'X2,Z2,Y2
                    Dim P4 As XYZ = looparr.Item(0).Item(idxArr.Item(KP)).GetEndPoint(1) 'X3,Z3,Y3

                    Dim Limit2 As Double = P2.DistanceTo(P3)
                    ' A pair is kept when the distance from edge k's end to edge KP's start is no
                    ' more than the span from k's start to KP's end. Along the wall, k from 0 to 2
                    ' and KP from 3 to 5 give 1 ≤ 5 and are kept. The reversed pair, k from 3 to 5
                    ' and KP from 0 to 2, gives 5 > 1 and is dropped.
                    If Limit2 <= P1.DistanceTo(P4) Then
                        Dim looparr1 As New CurveArray
                        For JJ As Integer = idxArr.Item(k) + 1 To idxArr.Item(k) + p - 1
                            looparr1.Append(looparr.Item(0).Item(JJ Mod looparr.Item(0).Size))
                        Next

                        ' p2a is the end of the last copied curve and p3a the start of the first.
                        ' The closing curve runs from p2a back to p3a, so looparr1 becomes a
                        ' closed chain.
                        Dim p2a As XYZ = looparr1.Item(looparr1.Size - 1).GetEndPoint(1)
                        Dim p3a As XYZ = looparr1.Item(0).GetEndPoint(0)
                        '如果是弧形墙            
                        If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Line) Then
                            ' A straight wall closes the chain with a line. Line.CreateBound
                            ' throws if the two points are closer than Revit's short-curve
                            ' tolerance.
                            Dim lineOffset As Line = Line.CreateBound(p2a, p3a)
                            looparr1.Append(lineOffset)
                        ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Arc) Then
                            Dim locationArc As Arc = TryCast(TryCast(RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall), Arc), Arc)
                            '弧起点的向量角度（以轴向量为基点）
                            Dim vec As New XYZ(locationArc.Center.X, locationArc.Center.Y, p2a.Z)
                            Dim dVec As XYZ = p2a - vec
                            Dim AVec As XYZ = p3a - vec
                            ' AngleTo gives 0 to π from the arc's XDirection, so an angle on the
                            ' negative side of Z × XDirection is mirrored to cover 0 to 2π.
                            Dim aStartAng As Double = locationArc.XDirection.AngleTo(dVec)
                            If dVec.DotProduct(XYZ.BasisZ.CrossProduct(locationArc.XDirection)) < 0 Then
                                aStartAng = 2 * Math.PI - aStartAng
                            End If

                            Dim aEndAng As Double = locationArc.XDirection.AngleTo(AVec)
                            If AVec.DotProduct(XYZ.BasisZ.CrossProduct(locationArc.XDirection)) < 0 Then
                                aEndAng = 2 * Math.PI - aEndAng
                            End If
                            ' flag is the Z of XDirection × YDirection, which is ±1 for a level
                            ' arc with unit axes. Multiplying by it negates both angles when the
                            ' arc's normal points down.
                            Dim flag As Double = locationArc.XDirection.CrossProduct(locationArc.YDirection).Z
                            aStartAng = aStartAng * flag
                            aEndAng = aEndAng * flag
                            ' The angles are put in order, and a sweep larger than π is replaced
                            ' by the shorter way round. Example: 0.2 and 6.0 give a sweep of 5.8,
                            ' so the end becomes 6.0 - 2π ≈ -0.283 and the pair becomes (-0.283,
                            ' 0.2).
                            If aStartAng > aEndAng Then
                                Dim temp As Double = aStartAng
                                aStartAng = aEndAng
                                aEndAng = temp
                            End If
                            If aEndAng - aStartAng > Math.PI Then
                                aEndAng = aEndAng - (2 * Math.PI)
                                Dim temp As Double = aStartAng
                                aStartAng = aEndAng
                                aEndAng = temp
                            End If
                            ' After the two swaps the start angle is below the end angle, which
                            ' Arc.Create needs along with the location arc's own axes.
                            Dim arc1 As Arc = Arc.Create(vec, dVec.GetLength(), aStartAng, aEndAng, locationArc.XDirection, locationArc.YDirection)
                            looparr1.Append(CType(arc1, Curve))
                        End If
                        ' Each closing loop is appended after the face loops, so callers find it
                        ' at a later index of looparr.
                        looparr.Append(looparr1)
                    End If
                End If
            Next
        End If
        Return looparr
    End Function

    ''' <summary>
    ''' Follows the same steps as GetDDWallSideEdgeArray, except that the edges which bound each
    ''' copied run are matched at the ddLv ProjectElevation plus ddOffset instead of the FdLv level.
    ''' </summary>
    Public Shared Function GetWallSideEdgeArray(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, wall As Autodesk.Revit.DB.Wall, ByRef offset As XYZ) As CurveArrArray
        Dim edgeArrArr As New EdgeArrayArray '墙侧面形成的环

        Dim looparr As New CurveArrArray  '墙侧面形成的闭合环  (顶部标高在最前)
        Dim opt As Options = app.Create.NewGeometryOptions
        opt.ComputeReferences = True
        ' Every Solid in the wall geometry is read. Its faces are chosen by whether the location
        ' curve is a Line or an Arc.
        Dim geoIterator As IEnumerator = wall.Geometry(opt).GetEnumerator()
        While geoIterator.MoveNext()
            Dim geoSolid As Solid = TryCast(geoIterator.Current, Solid)
            If Not geoSolid Is Nothing Then
                Dim faceIterator As FaceArrayIterator = geoSolid.Faces.ForwardIterator
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Line) Then
                    faceIterator.MoveNext()
                    Dim planface As PlanarFace = TryCast(faceIterator.Current, PlanarFace)
                    If Not planface Is Nothing Then
                        ' offset is half the wall width against the normal of the first planar
                        ' face. It is written only for straight walls and is overwritten by every
                        ' later solid that qualifies.
                        offset = -wall.Width * planface.ComputeNormal(New UV(0.5, 0.5)) / 2
                        Dim edgeIterator As EdgeArrayArrayIterator = planface.EdgeLoops.ForwardIterator
                        While edgeIterator.MoveNext()
                            Dim edgeArr As EdgeArray = TryCast(edgeIterator.Current, EdgeArray)
                            If Not edgeArr Is Nothing Then
                                edgeArrArr.Append(edgeArr)
                            End If
                        End While
                    End If
                ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Arc) Then
                    ' Only the first cylindrical face of each solid adds loops; later faces are
                    ' passed over.
                    Dim isFound As Boolean = False
                    While faceIterator.MoveNext()
                        If Not isFound Then
                            Dim cylinFace As CylindricalFace = TryCast(faceIterator.Current, CylindricalFace)
                            If Not cylinFace Is Nothing Then
                                Dim EdgeIterator As Autodesk.Revit.DB.EdgeArrayArrayIterator = cylinFace.EdgeLoops.ForwardIterator
                                While EdgeIterator.MoveNext()
                                    Dim eachArr As Autodesk.Revit.DB.EdgeArray = TryCast(EdgeIterator.Current, Autodesk.Revit.DB.EdgeArray)
                                    If Not eachArr Is Nothing Then edgeArrArr.Append(eachArr)
                                End While
                                isFound = True
                            End If
                        End If
                    End While
                End If
            End If
        End While
        Dim wallSideHeight As Double
        Dim ddLv, FdLv As Level
        Dim ddOffset, fdOffset As Double
        ddLv = Nothing : FdLv = Nothing
        ddOffset = 0 : fdOffset = 0
        RevitLib.RevitClass.GetWallHeightParameter(doc, wall, ddLv, FdLv, ddOffset, fdOffset)
        ' Feet throughout; this value is compared with the largest vertical rise of the edges in
        ' each loop.
        wallSideHeight = FdLv.Elevation + fdOffset - (ddLv.Elevation + ddOffset)

        ' The first loop whose tallest edge matches the side height is moved to index 0, and every
        ' other loop keeps its found order after it.
        Dim isSearchDD As Boolean = False
        For Each edgeArr As EdgeArray In edgeArrArr
            Dim looparrade As New CurveArray
            If Not isSearchDD Then
                ':-------------
                '计算各边的边长,并找到最大边长
                Dim graph1 As Double = 0.0#
                For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                    Dim graph As Double = 0.0#
                    graph = Math.Abs(edge.AsCurve.GetEndPoint(0).Z - edge.AsCurve.GetEndPoint(1).Z)
                    graph1 = Math.Max(graph1, graph)
                Next
                If double_equals(graph1, wallSideHeight) Then
                    isSearchDD = True
                    For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                        looparrade.Append(edge.AsCurve)
                    Next
                    looparr.Insert(looparrade, 0)
                    Continue For
                End If

            End If

            For Each edge As Autodesk.Revit.DB.Edge In edgeArr
                looparrade.Append(edge.AsCurve)
            Next
            looparr.Append(looparrade)
        Next

        '墙侧面闭合环也一样,完善从定位线到侧边线
        ':------------------
        Dim idxArr As New List(Of Integer)
        ' Extra loops are only looked for when the front loop has more than four curves.
        If looparr.Item(0).Size > 4 Then
            ' The base reference: ddLv ProjectElevation plus ddOffset. Edges lying entirely at
            ' this height, within 0.001, bound each run that is copied.
            Dim EndPtZ As Double = ddLv.ProjectElevation + ddOffset
            Dim idx As Integer = 0
            For Each CE As Autodesk.Revit.DB.Curve In looparr.Item(0)
                If double_equals(CE.GetEndPoint(0).Z, EndPtZ) AndAlso double_equals(CE.GetEndPoint(1).Z, EndPtZ) Then
                    idxArr.Add(idx)
                End If
                idx += 1
            Next
            ' Fewer than two base edges leaves looparr as the face loops only.
            If idxArr.Count < 2 Then
                Return looparr
            End If
            ' For each pair of neighbouring edges at EndPtZ, wrapping from the last to the first,
            ' p counts the index steps between them. With 8 edges and matches at 1 and 5, p is 4
            ' and then 8 - 5 + 1 = 4. The wrap continues to the edges before the first index.
            For k As Integer = 0 To idxArr.Count - 1
                '取得k到k+1的弧长(当k+1超过范围时,自动到第一个,之间包含几个点?)
                Dim p As Integer
                Dim KP As Integer = k + 1
                If KP = idxArr.Count Then
                    KP = 0
                    p = looparr.Item(0).Size - idxArr.Item(k) + idxArr.Item(0)
                Else
                    p = idxArr.Item(KP) - idxArr.Item(k)
                End If
                ' p below 3 means the two base edges have at most one curve between them, so no
                ' loop is formed.
                If p >= 3 Then
                    Dim P1 As XYZ = looparr.Item(0).Item(idxArr.Item(k)).GetEndPoint(0) 'X,Z,Y
                    Dim P2 As XYZ = looparr.Item(0).Item(idxArr.Item(k)).GetEndPoint(1) 'X1,Z1,Y1
                    Dim P3 As XYZ = looparr.Item(0).Item(idxArr.Item(KP)).GetEndPoint(0) 'X2,Z2,Y2
                    Dim P4 As XYZ = looparr.Item(0).Item(idxArr.Item(KP)).GetEndPoint(1) 'X3,Z3,Y3

                    Dim Limit2 As Double = P2.DistanceTo(P3)
                    ' Same distance test as the other variant: the gap between the pair's inner
                    ' ends must not exceed their outer span.
                    If Limit2 <= P1.DistanceTo(P4) Then
                        Dim looparr1 As New CurveArray
                        For JJ As Integer = idxArr.Item(k) + 1 To idxArr.Item(k) + p - 1
                            looparr1.Append(looparr.Item(0).Item(JJ Mod looparr.Item(0).Size))
                        Next

                        ' The chain of copied curves is closed from its last end p2a back to its
                        ' first start p3a.
                        Dim p2a As XYZ = looparr1.Item(looparr1.Size - 1).GetEndPoint(1)
                        Dim p3a As XYZ = looparr1.Item(0).GetEndPoint(0)
                        '如果是弧形墙            
                        If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Line) Then
                            Dim lineOffset As Line = Line.CreateBound(p2a, p3a)
                            looparr1.Append(lineOffset)
                        ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).[GetType]() Is GetType(Arc) Then
                            Dim locationArc As Arc = TryCast(TryCast(RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall), Arc), Arc)
                            '弧起点的向量角度（以轴向量为基点）
                            Dim vec As New XYZ(locationArc.Center.X, locationArc.Center.Y, p2a.Z)
                            Dim dVec As XYZ = p2a - vec
                            Dim AVec As XYZ = p3a - vec
                            Dim aStartAng As Double = locationArc.XDirection.AngleTo(dVec)
                            If dVec.DotProduct(XYZ.BasisZ.CrossProduct(locationArc.XDirection)) < 0 Then
                                aStartAng = 2 * Math.PI - aStartAng
                            End If

                            Dim aEndAng As Double = locationArc.XDirection.AngleTo(AVec)
                            If AVec.DotProduct(XYZ.BasisZ.CrossProduct(locationArc.XDirection)) < 0 Then
                                aEndAng = 2 * Math.PI - aEndAng
                            End If
                            ' A downward arc normal gives flag -1, which negates both angles
                            ' before they are ordered.
                            Dim flag As Double = locationArc.XDirection.CrossProduct(locationArc.YDirection).Z
                            aStartAng = aStartAng * flag
                            aEndAng = aEndAng * flag
                            If aStartAng > aEndAng Then
                                Dim temp As Double = aStartAng
                                aStartAng = aEndAng
                                aEndAng = temp
                            End If
                            ' The sweep is kept at π or less by moving the end back one turn and
                            ' swapping the two angles.
                            If aEndAng - aStartAng > Math.PI Then
                                aEndAng = aEndAng - (2 * Math.PI)
                                Dim temp As Double = aStartAng
                                aStartAng = aEndAng
                                aEndAng = temp
                            End If
                            ' The radius is the length of dVec, so the closing arc passes through
                            ' p2a.
                            Dim arc1 As Arc = Arc.Create(vec, dVec.GetLength(), aStartAng, aEndAng, locationArc.XDirection, locationArc.YDirection)
                            looparr1.Append(CType(arc1, Curve))
                        End If
                        ' The closed loop goes after the face loops in the returned array.
                        looparr.Append(looparr1)
                    End If
                End If
            Next
        End If
        Return looparr
    End Function

    ''' <summary>
    ''' The tolerance of 0.001 is absolute and suits the Revit feet values compared here, about 0.3
    ''' mm. 3.0 and 3.0009 compare equal while 3.0 and 3.002 do not, and NaN never equals anything.
    ''' </summary>
    Public Shared Function double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        If Math.Abs(a - b) < 0.001 Then
            Return True
        End If
        Return False
    End Function

    Private Sub CalcDoorWidthHeight(elem As Autodesk.Revit.DB.Element, ByRef width As Double(), ByRef height As Double(), ByRef Area As Double)
        Dim looparr As CurveArrArray = Nothing

        If Not looparr Is Nothing Then
            ' Loop 0 is not measured; only loops from index 1 onward add to the totals.
            For i As Integer = 1 To looparr.Size - 1
                Dim wallSideEleArr As CurveArray = looparr(i)
                Dim BW1 As Double = CType(CType(elem, Autodesk.Revit.DB.Wall).Location, Autodesk.Revit.DB.LocationCurve).Curve.GetEndPoint(0).Z
                If wallSideEleArr(0).GetEndPoint(0).Z = BW1 Then
                    ' Feet times feet times 304.8² gives square millimetres. Example: curves of 7
                    ' ft and 3 ft add 21 × 92903.04 ≈ 1,950,964 mm².
                    Area = Area + wallSideEleArr(0).ApproximateLength * wallSideEleArr(1).ApproximateLength * 304.8 * 304.8 '墙侧面闭合环的面积
                    Dim V1 As XYZ = wallSideEleArr(0).GetEndPoint(0)
                    Dim V2 As XYZ = wallSideEleArr(0).GetEndPoint(1)
                    Dim V3 As New XYZ(V1.X - V2.X, V1.Y - V2.Y, V1.Z - V2.Z)
                    Dim L1 As Curve = CType(CType(elem, Autodesk.Revit.DB.Wall).Location, Autodesk.Revit.DB.LocationCurve).Curve
                    Dim L2 As Double = L1.GetEndPoint(0).X - L1.GetEndPoint(1).X
                    Dim L3 As Double = L1.GetEndPoint(0).Y - L1.GetEndPoint(1).Y
                    Dim L4 As Double = L1.GetEndPoint(0).Z - L1.GetEndPoint(1).Z
                    ' The dot product of the first curve's direction with the location curve's
                    ' end-to-end vector. A value near zero means the first curve is perpendicular
                    ' to the wall line, so it is taken as the height and the second curve as the
                    ' width.
                    If Math.Abs(V3.X * L2 + V3.Y * L3 + V3.Z * L4) < 0.0001 Then
                        '定位线与侧边线的乘积绝对值
                        If width Is Nothing Then
                            ' The arrays grow by one per loop. ReDim makes a single slot when the
                            ' array is Nothing, ReDim Preserve adds one slot and keeps earlier
                            ' values, and the new value goes in the last slot.
                            ReDim width(0)
                        Else
                            ReDim Preserve width(width.Length)
                        End If
                        ' Width and height are both converted from feet to millimetres, and they
                        ' are written to the same index, so width(i) and height(i) always describe
                        ' the same loop.
                        width(width.Length - 1) = wallSideEleArr(1).ApproximateLength * 304.8

                        If height Is Nothing Then
                            ReDim height(0)
                        Else
                            ReDim Preserve height(height.Length)
                        End If
                        height(height.Length - 1) = wallSideEleArr(0).ApproximateLength * 304.8

                    Else
                        '定位线与侧边线
                        If width Is Nothing Then
                            ReDim width(0)
                        Else
                            ReDim Preserve width(width.Length)
                        End If
                        ' Otherwise the first curve runs along the wall and is taken as the width,
                        ' with the second curve as the height.
                        width(width.Length - 1) = wallSideEleArr(0).ApproximateLength * 304.8

                        If height Is Nothing Then
                            ReDim height(0)
                        Else
                            ReDim Preserve height(height.Length)
                        End If
                        height(height.Length - 1) = wallSideEleArr(1).ApproximateLength * 304.8
                    End If
                End If
            Next
        End If
    End Sub


    Private Function CalcDoorWindowArea2(ByRef area As Double, ByRef WallPlyArea As Double) As Double
        Dim drarea As Double = 0.0#
        ' Both ByRef totals are reset first, so any values passed in by the caller are discarded.
        area = 0.0#
        WallPlyArea = 0.0#
        Dim width As Double() = Nothing
        Dim height As Double() = Nothing

        If Not width Is Nothing Then
            For i As Integer = 0 To width.Length - 1
                Dim rectarea1 As Double = width(i) * height(i) '侧墙上各个开口面积
            Next
        Else
            drarea = drarea + 0.0
            WallPlyArea = WallPlyArea + 0.0#
        End If

        Dim height1 As Double = 0.0#
        Dim width1 As Double() = Nothing
        Dim height2 As Double() = Nothing

        If Not width1 Is Nothing Then
            If Not width1 Is Nothing Then
                For j As Integer = 0 To width1.Length - 1
                    Dim rectarea As Double = width1(j) * height2(j) '标高墙上各个开口面积
                Next
            End If
        Else
            height1 = height1 + 0.0
            WallPlyArea = WallPlyArea + 0.0#
        End If

        area = drarea + height1
    End Function

End Class
