' Finds where a host element's plan line crosses floor slabs, beams and openings within the host's
' height range, and turns each crossing into a level-line record.
' GetLevelLineGraphyWithGirderAndBoard builds LevelLineGraphy records for slabs and beams, gathers
' slab opening lines separately, and mirrors every record into a flat list of four items: piece,
' top, bottom, element id. GetPoleOverLineGraphy produces that same four-item layout for columns
' whose height overlap reaches half the wall height. CalcPoleLen adds up the length of the wall
' line that lies inside crossing columns and collects those columns' area shapes. Heights are
' handled in millimetres throughout.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices


Imports CADLib
Imports CADLib.Comm
Imports CADLib.BlockSearchClass
Imports CADLib.HatchTools
Imports CADLib.DecorateDrawClass
Imports CADLib.GraphicsMathLib.LayerObjectClass

Imports CptLib
Imports CptLib.UserCancelException

Imports Op = GraphicsMathLib.OverlayClass
Imports CADLib.GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass
Imports Ptr = CADLib.GraphicsMathLib.PositionRelationshipClass
Imports BaoWenDecorate.WallDecorate
Imports CptLib.DecorateDataClass
Imports ProjectXmlAndImge.CptInfoXn
Imports Func
Imports CptLib.Comm.SuiteBoard
Imports CadLib.CadUi.BaseGraphy
Imports Graphics2DLib
Imports CADLib.CadUi.BaseControlSystemClass
Imports CADLib.CptBlockClass
Imports CADLib.CadUi.BaseGraphyForDefault
Imports Wtsd = CptCalc.WallTriSolid
Imports CADLib.BaseObjClass
Imports Label = CPTCalc.ConstructLabelClass
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ElevationLib
Imports ProjectXmlAndImge
Imports SqlDB.DatabaseOperClass
Imports lk = LockClass.LockCLass


Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "生成NQM附近地板孔洞"
    ''' <summary>
    ''' 生成NQM附近地板孔洞
    ''' </summary>
    ''' <param name="host">墙面构件</param>
    ''' <param name="poleOrWallAreaGraphy">柱子或者异形柱面积图形</param>
    ''' <param name="xs">降版个数</param>
    ''' <param name="mbGirderCondition">梁高*梁宽</param>
    ''' <param name="lineGraphy">接线图形</param>
    ''' <param name="poleWallGirderLineParam">柱子或者梁线图形参数</param>
    ''' <param name="colCrossFloor">相交地板构件集合</param>
    ''' <param name="colCrossGirder">相交梁构件集合</param>
    ''' <param name="isCalcEdgeOverlay">是否计算板边重叠，不计算板边重叠方向</param>
    ''' <param name="wallGirderBoardLineParam">墙相关的梁板线图形参数</param>
    ''' <param name="colFloorHoleLevelGraphy">地板孔洞水平线集合</param>
    ''' <returns>交线的水平阴影线图形集合</returns>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element, ByVal poleOrWallAreaGraphy As _
    GraphicsBlock, ByVal xs As Double, ByVal mbGirderCondition As Double, ByVal lineGraphy As GraphicsBlock, _
    poleWallGirderLineParam As Collection, colCrossFloor As Collection, colCrossGirder As Collection, _
    isCalcEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        ' Holds LevelLineGraphy records for slab and beam crossings only. Opening lines go to
        ' colFloorHoleLevelGraphy instead.
        Dim hatchAreaBoldBorderColl As New Collection
        ' An existing list from the caller is appended to, not cleared, so earlier four-item
        ' groups stay in front of the new ones.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If
        ' The opening-line output is always replaced, so the caller never sees entries from a
        ' previous call.
        colFloorHoleLevelGraphy = New Collection
        ' With no slabs and no beams the method returns at once. In that case the entries in
        ' poleWallGirderLineParam are not copied into the outputs either.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            Return hatchAreaBoldBorderColl
        End If
        Dim roomHatchGraph As GraphicsBlock = Nothing

        ' The host's area shape is required. If none is found, the result is empty and neither
        ' output list gets new entries.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, roomHatchGraph)
        If roomHatchGraph Is Nothing Then
            Return hatchAreaBoldBorderColl
        End If
        Dim absUpheight As Double = 0
        Dim absDownheight As Double = 0

        ' The class name decides which height routine applies: column heights, wall heights, or
        ' the generic component elevation for anything else.
        Dim hostClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, m_doc, "房间")

        Dim jd As New Judgement
        If jd.IsPole(hostClassName) Then
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, absUpheight, absDownheight)

        ElseIf jd.IsWall(hostClassName) Then
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, absUpheight, absDownheight)

        Else
            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, host, absUpheight, absDownheight)

        End If
        Dim gc As New GriderClass
        Dim sproomName As String = String.Empty
        ' Starts as the host area. Once a slab or beam overlaps the line and poleOrWallAreaGraphy
        ' is given, it is switched to that shape and stays switched for the rest of the call.
        Dim nhb As GraphicsBlock = roomHatchGraph
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Element In colCrossFloor


                ' Each slab's coefficient is compared with 1 using a 0.0001 tolerance, both here
                ' and below.
                Dim bxs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem, False)
                ' When the caller's xs differs from 1, only slabs whose own coefficient also
                ' differs from 1 are kept. When xs is 1, every slab is examined.
                If Abs(xs - 1) > 0.0001 AndAlso Abs(bxs - 1) < 0.0001 Then
                    Continue For
                End If
                ' These are Integers, so any Double assigned to them below is rounded to whole
                ' millimetres.
                Dim mbUpheight As Integer = 0
                Dim mbDownheight As Integer = 0
                If Abs(bxs - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, mbUpheight, mbDownheight)
                Else
                    ' Revit stores lengths in feet; multiplying by 304.8 gives millimetres.
                    Dim bb As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    Dim mbUpheightXs As Double = bb.Max.Z * 304.8
                    Dim mbDownheightXs As Double = bb.Min.Z * 304.8
                    Dim hbPly As Double = GetBoardPlyByType(m_doc, elem)

                    If hbPly = 0 Then
                        mbUpheight = mbUpheightXs
                        mbDownheight = mbDownheightXs
                    Else
                        ' The band is centred on the box midpoint and its height is the type
                        ' thickness times the coefficient. Example: box 3000–3200, thickness 120,
                        ' coefficient 2 gives 3220 and 2980.
                        mbUpheight = (mbUpheightXs + mbDownheightXs + hbPly * bxs) / 2
                        mbDownheight = (mbUpheightXs + mbDownheightXs - hbPly * bxs) / 2
                    End If
                End If
                ' Only slabs whose height band overlaps the host's top-to-bottom range take part.
                If IsCross(absUpheight, absDownheight, mbUpheight, mbDownheight, 0) Then
                    '与地板线面相交，取地板底部面
                    Dim boardBottomAreaGraphy As GraphicsBlock = GetBoardBottomAreaObj(elem)


                    If boardBottomAreaGraphy IsNot Nothing Then
                        '与地板线相交的图形
                        Dim overObjs() As GraphicsBlock = Nothing
                        ' overObjs receives the pieces of the host line that fall on the slab's
                        ' bottom area.
                        Op.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, boardBottomAreaGraphy, overObjs)
                        If overObjs IsNot Nothing Then
                            If poleOrWallAreaGraphy IsNot Nothing Then
                                nhb = poleOrWallAreaGraphy
                            End If

                            Dim NotOverGraphy() As GraphicsBlock = Nothing
                            ' Gives the parts of the slab bottom area that do not overlap nhb. It
                            ' is used below to trim line pieces when a column or wall shape was
                            ' supplied.
                            Op.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, boardBottomAreaGraphy, nhb, NotOverGraphy)

                            ' When nhb overlaps the slab, pieces are only produced with
                            ' isCalcEdgeOverlay False. With it True this branch adds nothing, and
                            ' the slab edge is left to the edge-overlap calculation.
                            If Op.IsOverGraphy1(nhb, boardBottomAreaGraphy) Then

                                For Each tempObj As GraphicsBlock In overObjs
                                    If isCalcEdgeOverlay = False Then
                                        ' Each piece is clipped against every non-overlapping
                                        ' region, so only the parts outside the column or wall
                                        ' area become records. One piece may yield several
                                        ' records.
                                        If poleOrWallAreaGraphy IsNot Nothing AndAlso NotOverGraphy IsNot Nothing Then
                                            For Each obj1 As GraphicsBlock In NotOverGraphy
                                                '与地板相交的图形
                                                Dim overObjs1() As GraphicsBlock = Nothing
                                                '水平线图形
                                                Op.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, tempObj, obj1, overObjs1)
                                                If overObjs1 IsNot Nothing Then
                                                    For Each newTempObj As GraphicsBlock In overObjs1
                                                        Dim neObj As New LevelLineGraphy
                                                        neObj.lineGraphy = newTempObj
                                                        neObj.upheight = mbUpheight
                                                        neObj.downheight = mbDownheight
                                                        neObj.elem = elem
                                                        hatchAreaBoldBorderColl.Add(neObj)
                                                        wallGirderBoardLineParam.Add(newTempObj)
                                                        wallGirderBoardLineParam.Add(mbUpheight)
                                                        wallGirderBoardLineParam.Add(mbDownheight)
                                                        wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                                    Next

                                                End If
                                            Next
                                        Else
                                            ' Without a column or wall shape, or without
                                            ' non-overlapping regions, the whole piece is kept.
                                            Dim neObj As New LevelLineGraphy
                                            neObj.lineGraphy = tempObj
                                            neObj.upheight = mbUpheight
                                            neObj.downheight = mbDownheight
                                            neObj.elem = elem
                                            hatchAreaBoldBorderColl.Add(neObj)
                                            wallGirderBoardLineParam.Add(tempObj)
                                            wallGirderBoardLineParam.Add(mbUpheight)
                                            wallGirderBoardLineParam.Add(mbDownheight)
                                            wallGirderBoardLineParam.Add(elem.Id.IntegerValue)

                                        End If
                                    End If
                                Next
                            Else
                                ' When nhb and the slab do not overlap, every piece on the slab is
                                ' recorded as it is.
                                For Each tempObj As GraphicsBlock In overObjs


                                    Dim neObj As New LevelLineGraphy
                                    neObj.lineGraphy = tempObj
                                    neObj.upheight = mbUpheight
                                    neObj.downheight = mbDownheight
                                    neObj.elem = elem
                                    hatchAreaBoldBorderColl.Add(neObj)
                                    wallGirderBoardLineParam.Add(tempObj)
                                    wallGirderBoardLineParam.Add(mbUpheight)
                                    wallGirderBoardLineParam.Add(mbDownheight)
                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)

                                Next

                            End If


                            ' Openings are checked for every slab whose bottom area was found and
                            ' whose overlap call returned pieces. Opening lines use that slab's
                            ' heights and element.
                            Dim holeobjs As Collection = gc.GetHoleObj(m_doc, m_app, elem)
                            If holeobjs IsNot Nothing AndAlso holeobjs.Count > 0 Then
                                For Each tholeAreaGraphy As GraphicsBlock In holeobjs
                                    ' Reuses overObjs, so from here on it holds the line pieces
                                    ' inside this opening rather than the slab pieces.
                                    Op.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tholeAreaGraphy, overObjs)
                                    If overObjs IsNot Nothing Then
                                        ' Uses the same slab overlap test as above. Opening pieces
                                        ' are skipped when isCalcEdgeOverlay is True, and for WQM
                                        ' hosts when they lie on the slab boundary path.
                                        If Op.IsOverGraphy1(nhb, boardBottomAreaGraphy) Then
                                            For Each tempObj As GraphicsBlock In overObjs
                                                If isCalcEdgeOverlay = False Then
                                                    '生成孔洞线
                                                    If Op.IsOnObjPath(boardBottomAreaGraphy, tempObj) AndAlso jd.IsWQM(hostClassName) Then
                                                        '柱子临着孔洞的线按板边重叠计算，此时屏蔽该别结果
                                                        Continue For
                                                    End If
                                                    Dim neObj As New LevelLineGraphy
                                                    neObj.lineGraphy = tempObj
                                                    neObj.upheight = mbUpheight
                                                    neObj.downheight = mbDownheight
                                                    neObj.elem = elem
                                                    colFloorHoleLevelGraphy.Add(neObj)
                                                    wallGirderBoardLineParam.Add(tempObj)
                                                    wallGirderBoardLineParam.Add(mbUpheight)
                                                    wallGirderBoardLineParam.Add(mbDownheight)
                                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)

                                                End If
                                            Next
                                        Else
                                            ' Without overlap every opening piece is kept,
                                            ' whatever the host class and isCalcEdgeOverlay.
                                            For Each tempObj As GraphicsBlock In overObjs
                                                '生成孔洞线
                                                Dim neObj As New LevelLineGraphy
                                                neObj.lineGraphy = tempObj
                                                neObj.upheight = mbUpheight
                                                neObj.downheight = mbDownheight
                                                neObj.elem = elem
                                                colFloorHoleLevelGraphy.Add(neObj)
                                                wallGirderBoardLineParam.Add(tempObj)
                                                wallGirderBoardLineParam.Add(mbUpheight)
                                                wallGirderBoardLineParam.Add(mbDownheight)
                                                wallGirderBoardLineParam.Add(elem.Id.IntegerValue)

                                            Next

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next


        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            ' Beams pass through filters in order: parallel-line skip, coefficient skip,
            ' section-size skip, then the height-overlap test.
            For Each elem As Element In colCrossGirder
                Dim bxs As Double = 1
                ' Only beams located by a curve get a coefficient from their location line. Others
                ' keep coefficient 1 and skip the parallel test.
                If TypeOf elem.Location Is LocationCurve Then
                    Dim girderLineGraphy As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, elem)
                    ' For NQM and WQM hosts, a beam whose location line is parallel to the host
                    ' line is ignored entirely.
                    If (jd.IsNQM(hostClassName) OrElse jd.IsWQM(hostClassName)) AndAlso GraphicsMathLib.LayerObjectClass.IsParallelObj(girderLineGraphy, lineGraphy) Then
                        '柱子和区域墙不考虑与梁的平行线高度的影响
                        Continue For
                    End If
                    bxs = GriderClass.GetGirderXS(girderLineGraphy, elem)
                End If


                ' Same coefficient rule as for slabs: with xs not 1, beams with coefficient 1 are
                ' dropped.
                If Abs(xs - 1) > 0.0001 AndAlso Abs(bxs - 1) < 0.0001 Then
                    Continue For
                End If
                Dim mbUpheight As Integer = 0
                Dim mbDownheight As Integer = 0
                Dim mbHeight As Double = 0
                Dim mbWidth As Double = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, mbWidth, mbHeight, Nothing)
                ' The section product must strictly exceed mbGirderCondition. Example: 200 × 400 =
                ' 80000 against a limit of 80000 is skipped.
                If mbWidth * mbHeight <= mbGirderCondition Then
                    Continue For
                End If

                If Abs(bxs - 1) < 0.0001 Then
                    '获取梁的标高
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, mbDownheight, mbUpheight)
                Else
                    Dim girderheight As Double = 0
                    ' The box midpoint is kept and a band of this height is built around it.
                    ' Unlike slabs, the height is not multiplied by the coefficient.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderheight, 0, Nothing)
                    Dim bb As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    Dim mbUpheightXs As Double = bb.Max.Z * 304.8
                    Dim mbDownheightXs As Double = bb.Min.Z * 304.8
                    If girderheight = 0 Then
                        mbUpheight = mbUpheightXs
                        mbDownheight = mbDownheightXs
                    Else
                        mbUpheight = (mbUpheightXs + mbDownheightXs + girderheight) / 2
                        mbDownheight = (mbUpheightXs + mbDownheightXs - girderheight) / 2
                    End If
                End If
                ' Beam heights come first here and the host range second, the reverse of the slab
                ' test.
                If IsCross(mbUpheight, mbDownheight, absUpheight, absDownheight, 0) Then
                    Dim girderAreaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
                    '与梁面图形相交，生成梁底阴影边框
                    If girderAreaGraphy IsNot Nothing Then
                        Dim overObjs() As GraphicsBlock = Nothing
                        Op.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaGraphy, overObjs)

                        If overObjs IsNot Nothing Then
                            ' Same one-way switch of nhb as in the slab loop, so a later beam or
                            ' slab uses the supplied shape.
                            If poleOrWallAreaGraphy IsNot Nothing Then
                                nhb = poleOrWallAreaGraphy
                            End If

                            ' With overlap, pieces lying on the beam outline are dropped only when
                            ' isCalcEdgeOverlay is False. All other pieces are recorded.
                            If Op.IsOverGraphy1(nhb, girderAreaGraphy) Then
                                For Each tempObj As GraphicsBlock In overObjs
                                    '生成孔洞线
                                    If isCalcEdgeOverlay = False AndAlso Op.IsOnObjPath(girderAreaGraphy, tempObj) Then
                                        '柱子临着孔洞的线按板边重叠计算，此时屏蔽该别结果
                                        Continue For
                                    End If
                                    Dim neObj As New LevelLineGraphy
                                    neObj.lineGraphy = tempObj
                                    neObj.upheight = mbUpheight
                                    neObj.downheight = mbDownheight
                                    neObj.elem = elem
                                    hatchAreaBoldBorderColl.Add(neObj)
                                    wallGirderBoardLineParam.Add(tempObj)
                                    wallGirderBoardLineParam.Add(mbUpheight)
                                    wallGirderBoardLineParam.Add(mbDownheight)
                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                Next
                            Else
                                ' Without overlap every piece on the beam area is recorded.
                                For Each tempObj As GraphicsBlock In overObjs
                                    Dim neObj As New LevelLineGraphy
                                    neObj.lineGraphy = tempObj
                                    neObj.upheight = mbUpheight
                                    neObj.downheight = mbDownheight
                                    neObj.elem = elem
                                    hatchAreaBoldBorderColl.Add(neObj)
                                    wallGirderBoardLineParam.Add(tempObj)
                                    wallGirderBoardLineParam.Add(mbUpheight)
                                    wallGirderBoardLineParam.Add(mbDownheight)
                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                Next
                            End If

                        End If

                    End If


                End If
            Next
        End If
        ' Entries from the caller are appended after the slab and beam records, in the same
        ' four-item layout.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' Collection indexes start at 1, so groups begin at 1, 5, 9 and so on. The count must
            ' be a multiple of 4, or l + 3 runs past the end.
            For l = 1 To poleWallGirderLineParam.Count Step 4
                ' A group is skipped when its piece is Nothing, or its id is DBNull or 0. No
                ' element lookup is tried for such groups.
                If poleWallGirderLineParam(l) IsNot Nothing AndAlso _
                    IsDBNull(poleWallGirderLineParam(l + 3)) = False AndAlso poleWallGirderLineParam(l + 3) <> 0 Then

                    Dim neObj As New LevelLineGraphy
                    neObj.lineGraphy = poleWallGirderLineParam(l)
                    neObj.upheight = poleWallGirderLineParam(l + 1)
                    neObj.downheight = poleWallGirderLineParam(l + 2)
                    ' The element is looked up again in m_doc from the stored integer id.
                    neObj.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(l + 3))))
                    hatchAreaBoldBorderColl.Add(neObj)
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(l))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(l + 1))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(l + 2))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(l + 3))
                End If
            Next
        End If
        Return hatchAreaBoldBorderColl


    End Function
#End Region
#Region "获取NQM墙与柱子的相交线长度"
    ''' <summary>
    ''' 获取NQM墙与柱子的相交线长度
    ''' </summary>
    Private Function GetPoleOverLineGraphy(ByVal nqmDecorate As Element, ByVal nqmLineGraphy As _
    GraphicsBlock, ByVal nqmUpheight As Double, ByVal nqmDownheight As Double, _
    ByVal colCrossPole As Collection, ByRef poleLen As Double) As Collection
        ' Returns Nothing rather than an empty collection when there are no columns, and poleLen
        ' is then left unchanged.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return Nothing
        End If
        Dim resultColl As New Collection
        ' The wall height sets the threshold below: a column counts only if its height overlap is
        ' at least half of it.
        Dim docHeight As Double = GetWallHeight(m_doc, nqmDecorate)
        Dim absUpheight As Double = 0
        Dim absDownheight As Double = 0

        Dim poleLineGraphy As GraphicsBlock = Nothing
        Dim nqmLineOverGraphyArr() As GraphicsBlock = Nothing
        For Each col2 As Element In colCrossPole
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, col2, absUpheight, absDownheight)
            Dim len As Double = 0
            ' Heights are converted to Integer with CInt, which rounds, before the overlap test.
            ' The stored group keeps the unrounded column heights.
            Dim pbUpheight As Integer = CInt(nqmUpheight)
            Dim pbDownheight As Integer = CInt(nqmDownheight)
            Dim absUpheightTemp As Integer = CInt(absUpheight)
            Dim absDownheightTemp As Integer = CInt(absDownheight)
            Dim lenTemp As Integer = CInt(len)
            ' len is taken from lenTemp after the call, so the threshold test depends on the value
            ' IsCross leaves there.
            Dim ret As Boolean = IsCross(pbUpheight, pbDownheight, absUpheightTemp, absDownheightTemp, lenTemp)
            len = lenTemp
            If ret Then
                '高度相交
                If len >= docHeight / 2 Then
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, col2, poleLineGraphy)
                    If poleLineGraphy IsNot Nothing Then
                        ' Gives the pieces of the wall line that lie inside the column's area
                        ' shape.
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, nqmLineGraphy, poleLineGraphy, nqmLineOverGraphyArr)
                        If nqmLineOverGraphyArr IsNot Nothing Then
                            For Each item In nqmLineOverGraphyArr
                                ' Adds to whatever value poleLen had on entry, so the caller must
                                ' set it before the call.
                                poleLen += item.CalcLen
                                ' Each piece yields a four-item group: piece, column top, column
                                ' bottom, column id. This matches what
                                ' GetLevelLineGraphyWithGirderAndBoard reads from
                                ' poleWallGirderLineParam.
                                resultColl.Add(item)
                                resultColl.Add(absUpheight)
                                resultColl.Add(absDownheight)
                                resultColl.Add(col2.Id.IntegerValue)
                            Next

                        End If

                    End If

                End If
            End If
        Next
        ' An empty collection means columns were supplied but none met the height or overlap
        ' conditions.
        Return resultColl
    End Function
#End Region

#Region "计算建筑柱子构件按墙面顺序的长度和"
    ''' <summary>
    ''' 计算建筑柱子构件按墙面顺序的图形
    ''' </summary>
    ''' <param name="colCrossPole">相交的建筑柱子构件集合</param>
    ''' <param name="wall">墙面构件</param>
    Private Function CalcPoleLen(ByVal colCrossPole As Collection, ByVal wall As Element, isT As Boolean, ByRef PoleObjs() As GraphicsBlock) As Double
        ' With no columns, 0 is returned and PoleObjs is left as passed.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        Dim total As Double = 0
        Dim wallUpheight As Integer = 0
        Dim wallDownheight As Integer = 0
        ' The wall range is read into Integer variables and compared with each column's range,
        ' also in Integers.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpheight, wallDownheight)
        Dim wallgp As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        For Each tp2 As Element In colCrossPole
            Dim cuphg As Integer = 0
            Dim cdowhg As Integer = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, tp2, cuphg, cdowhg)
            Dim flag As Integer = 0
            ' Only columns whose height range overlaps the wall's range are measured.
            If BaseGraphy.IsCross(wallUpheight, wallDownheight, cuphg, cdowhg, flag) Then
                Dim tc As Double = 0
                Dim poleegp As GraphicsBlock() = Nothing
                Dim col2gp As CadLib.GraphicsBlock = Nothing
                ' Columns whose area shape cannot be obtained are skipped and add nothing.
                If ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, tp2, col2gp) Then
                    ' Gives the pieces of the wall's line shape lying inside the column's area.
                    ' Their lengths are summed per column.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, _
                       wallgp, col2gp, poleegp)

                    If poleegp IsNot Nothing AndAlso poleegp.Length <> 0 Then
                        For Each gb As GraphicsBlock In poleegp
                            tc += gb.CalcLen
                        Next
                        ' A column whose pieces sum to zero length is neither counted nor added to
                        ' PoleObjs.
                        If tc <> 0 Then
                            total += tc
                            If PoleObjs Is Nothing Then
                                ReDim PoleObjs(0)
                            Else
                                ' The upper bound becomes the old length, adding one slot.
                                ' Example: length 2 becomes length 3, and the new shape goes at
                                ' index 2.
                                ReDim Preserve PoleObjs(PoleObjs.Length)
                            End If
                            PoleObjs(PoleObjs.Length - 1) = col2gp
                        End If
                    End If
                End If
            End If
        Next
        ' Returns the total length of wall line inside crossing columns. PoleObjs is appended to,
        ' not cleared, so shapes from earlier calls remain.
        Return total
    End Function
#End Region

End Class
