' Finds the beams, floors and other building parts that cross a wall and adds up the part of each
' one's height band that meets the wall, for each side line of the wall. GetLevelAreaGraphy builds
' LevelAreaGraphy entries from crossing girders and floors whose plan shapes overlap a given area
' shape, plus separate entries for the floors' holes. GetWallDTGirderAreaByEntity gets the line
' entries for each side line from GetLevelLineGraphy, adds pole data, groups the entries by
' elevation and removes repeats. It then adds length times crossing height into ByRef totals
' chosen by component class name, and subtracts floor-hole amounts. Heights are in millimetres,
' converted from Revit feet by 304.8.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI.Selection

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports CPTCalc.Point2d
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "获取粉刷区域"
    '获取标高与墙两侧面正交的面域集合
    Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal curPly As Double,
                                     ByVal isContainVerticalGirder As Boolean, ByVal xs As Double,
                                     ByVal areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection,
                                     ByVal colCrossGirder As Collection,
                                     ByVal colCrossFloor As Collection,
                                     ByRef colFloorHoleLevelGraphy As Collection,
                                     ByRef GirderBoardAreaParam As Collection) As Collection
        ' The result starts empty and is returned as is when there is nothing to test or the
        ' wall's plan shapes cannot be built.
        Dim colLevelGraphy As New Collection
        ' Assigned before any early return, so the caller gets an empty collection rather than
        ' Nothing even when no crossing element is found.
        GirderBoardAreaParam = New Collection
        Dim priorParamCount As Integer = 0
        ' This count is taken before the girder and floor loops append to the same collection.
        If poleWallGirderAreaParam IsNot Nothing Then priorParamCount = poleWallGirderAreaParam.Count
        ' The early return needs both crossing lists to be empty; one non-empty list is enough to
        ' go on.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return colLevelGraphy
        End If
        ' Set only past the early return, so when both lists are empty the caller's hole
        ' collection is left as it was passed in.
        colFloorHoleLevelGraphy = New Collection
        Dim dupheight As Double = 0
        Dim ddownHeight As Double = 0
        ' Fills the wall's absolute top and bottom elevations; each crossing element below is
        ' tested against this height band.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, dupheight, ddownHeight)
        Dim wallmidgraphy As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallgraph As GraphicsBlock = GetWallGraphy(wall, curPly)
        Dim ply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        ' When the type gives no thickness, the wall's own Width (feet) is turned into
        ' millimetres; the cast needs the element to be a Revit Wall.
        If ply = 0 Then
            ply = (CType(wall, Autodesk.Revit.DB.Wall).Width * 304.8)
        End If
        If wallmidgraphy Is Nothing OrElse wallgraph Is Nothing Then Return colLevelGraphy
        Dim isTShapeWall As Boolean = Me.IsTWall(wall)

        Dim girderHelper As New GriderClass()

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As Element In colCrossGirder
                Dim girderUpHeight As Integer = 0
                Dim girderDownHeight As Integer = 0
                Dim girderGraphy As GraphicsBlock = GriderClass.GetGirderLine(girder)
                girderGraphy = girderHelper.GetExtendGirderLocation(girderGraphy, girder, colCrossGirder)
                If Not girderGraphy Is Nothing Then
                    ' When the girder's XS is 1 its heights come from GetQFAbsoluteUDHeight; any
                    ' other value uses the bounding box in the girder's owner view.
                    If Abs(GriderClass.GetGirderXS(girderGraphy, girder) - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDownHeight, girderUpHeight)
                    Else
                        Dim bobj As BoundingBoxXYZ = girder.get_BoundingBox(m_doc.GetElement(girder.OwnerViewId))
                        Dim groupHeight As Double = bobj.Max.Z * 304.8
                        Dim groupDownHeight As Double = bobj.Min.Z * 304.8
                        ' The band is centred on the box's mid elevation with the girder height
                        ' from GetGriderHeight.
                        Dim grpmidHeight As Double = (groupHeight + groupDownHeight) / 2
                        Dim oldgrouph As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, girder, oldgrouph, 0, m_app)
                        girderUpHeight = grpmidHeight + oldgrouph / 2
                        girderDownHeight = grpmidHeight - oldgrouph / 2
                        ' Shifts the band so its top lines up with the wall top while keeping its
                        ' height, e.g. midpoint 3000 and height 600 give 3300/2700; with a wall
                        ' top of 3500 the shift is 200, giving 3500/2900.
                        Dim xdif As Double = dupheight - girderUpHeight
                        girderUpHeight += xdif
                        girderDownHeight += xdif
                    End If
                    Dim crossHeight As Integer = 0
                    If IsCross(dupheight, ddownHeight, girderUpHeight, girderDownHeight, crossHeight) Then
                        ' For T-shaped walls, a polyline girder is kept only if it is parallel to
                        ' the wall midline and IsAnGirder returns false; non-polyline girders
                        ' always go on.
                        If isTShapeWall Then
                            If TypeOf girderGraphy Is PolyLineBlock Then
                                If LayerObjectClass.IsParallelObj(wallmidgraphy, girderGraphy) Then
                                    Dim height As Double = 0
                                    MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0, height, Nothing)
                                    If IsAnGirder(wallmidgraphy, ply, girderGraphy, height) Then
                                        Continue For
                                    End If
                                Else
                                    Continue For
                                End If
                            End If
                        Else
                            ' For other walls, a non-parallel polyline girder is dropped unless
                            ' isContainVerticalGirder is set.
                            If TypeOf girderGraphy Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not LayerObjectClass.IsParallelObj(wallmidgraphy, girderGraphy) Then
                                Continue For
                            End If
                        End If

                        Dim girderPly As Integer = 0
                        Dim girderX As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderX, girderPly, m_app)

                        ' The girder's plan area comes from GetAreaObj with half the girder
                        ' thickness, and it counts only if it overlaps the area shape passed in.
                        Dim girdermidgraphy As GraphicsBlock = GetAreaObj(girderGraphy, girderPly / 2)
                        If Not girdermidgraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, girdermidgraphy) Then
                            Dim lags As New LevelAreaGraphy
                            lags.areaGraphy = girdermidgraphy
                            lags.upheight = girderUpHeight
                            lags.downheight = girderDownHeight
                            lags.elem = girder
                            colLevelGraphy.Add(lags)


                            ' The same entry goes into the caller's output and, converted, into
                            ' the shared pole/wall/girder list.
                            GirderBoardAreaParam.Add(lags)
                            poleWallGirderAreaParam.Add(lags.ToOverObjClass)
                        End If
                    End If
                End If
            Next
        End If

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Element In colCrossFloor
                Dim xsf As Double = 1
                If TypeOf floor Is FamilyInstance = False Then
                    xsf = BoardClass.GetBoardXS(floor.Document, m_app, floor, False)
                End If

                ' A floor whose own XS is 1 is skipped when the passed xs is not 1.
                If Abs(xs - 1) > 0.0001 AndAlso Abs(xsf - 1) < 0.0001 Then Continue For
                Dim boardupHeight As Integer = 0
                Dim boarddownHeight As Integer = 0
                ' XS of 1 takes the stored absolute heights; otherwise heights come from the
                ' bounding box in the owner view.
                If Abs(xsf - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, floor, boardupHeight, boarddownHeight)
                Else
                    Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, floor)
                    Dim bobj As BoundingBoxXYZ = floor.get_BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                    Dim groupHeight As Double = bobj.Max.Z * 304.8
                    Dim groupDownHeight As Double = bobj.Min.Z * 304.8
                    ' With no type thickness the whole box height is used; otherwise a band of
                    ' that thickness is centred on the box middle, e.g. box 2900–3100 with
                    ' thickness 120 gives 3060/2940.
                    If boardPly = 0 Then
                        boardupHeight = groupHeight
                        boarddownHeight = groupDownHeight
                    Else
                        boardupHeight = (groupHeight + groupDownHeight + boardPly) / 2
                        boarddownHeight = (groupHeight + groupDownHeight - boardPly) / 2
                    End If
                End If

                Dim crossHeight As Integer = 0
                If IsCross(dupheight, ddownHeight, boardupHeight, boarddownHeight, crossHeight) Then
                    Dim boardgraph As GraphicsBlock = GetBoardBottomAreaObj(floor)
                    If Not boardgraph Is Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, boardgraph) Then
                        Dim lags As New LevelAreaGraphy
                        lags.areaGraphy = boardgraph
                        lags.upheight = boardupHeight
                        lags.downheight = boarddownHeight
                        lags.elem = floor
                        colLevelGraphy.Add(lags)

                        GirderBoardAreaParam.Add(lags)
                        poleWallGirderAreaParam.Add(lags.ToOverObjClass)
                        ' Holes are collected only for floors that passed both the height and
                        ' overlap tests, and carry the floor's height band.
                        Dim holegraphy As Collection = girderHelper.GetHoleObj(m_doc, m_app, floor)
                        If holegraphy IsNot Nothing AndAlso holegraphy.Count > 0 Then
                            For Each oriGraphy As GraphicsBlock In holegraphy
                                If OverlayClass.IsOverGraphy1(areaGraphy, oriGraphy) Then
                                    Dim holelags As New LevelAreaGraphy
                                    holelags.areaGraphy = oriGraphy
                                    holelags.upheight = boardupHeight
                                    holelags.downheight = boarddownHeight
                                    holelags.elem = floor
                                    colFloorHoleLevelGraphy.Add(holelags)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' Each entry of poleWallGirderAreaParam goes back into colLevelGraphy, with the
        ' element looked up by id. Only entries present before this call are taken, since
        ' the loops above already added their own.
        If poleWallGirderAreaParam IsNot Nothing AndAlso priorParamCount > 0 Then
            ' Indexes are 1-based, as the VB Collection requires.
            For paramIndex As Integer = 1 To priorParamCount
                Dim areaparam As OverObjClass = CType(poleWallGirderAreaParam(paramIndex), OverObjClass)
                Dim lags As New LevelAreaGraphy
                lags.areaGraphy = areaparam.obj
                lags.upheight = areaparam.upHeight
                lags.downheight = areaparam.downHeight
                ' The element is looked up again from the stored integer id, so an id that is no
                ' longer in the document gives a Nothing element.
                lags.elem = m_doc.GetElement(New ElementId(areaparam.id))
                colLevelGraphy.Add(lags)
            Next
        End If
        Return colLevelGraphy
    End Function

    Public Function GetWallDTGirderAreaByEntity(ByVal wall As Element, ByVal colDTSideLineObj As Collection, ByVal xs As Double,
                                                ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo),
                                                ByRef dtRFQGirderArea As Double, ByVal colCrossFloor As Collection,
                                                ByVal poleWallGirderLineParam As Collection, ByVal colCrossPole As Collection,
                                                ByVal colCrossWallParam As Collection, ByRef dtGirderArea As Double,
                                                ByRef dtFloorArea As Double, ByRef col3DCheckId As Collection,
                                                ByRef yzqarea As Double, ByVal colCrossYZQ As Collection,
                                                ByRef yzbArea As Double, ByVal colCrossYZB As Collection,
                                                ByRef yzzArea As Double, ByVal colCrossYZZ As Collection,
                                                ByRef yzlArea As Double, ByVal colCrossYZL As Collection,
                                                Optional ByVal AreaCGCondition As Double = 0,
                                                Optional ByVal limitDownHeight As Integer = 0) As Collection
        ' Nothing is returned only when every crossing list is empty; any one non-empty list makes
        ' the side lines get processed.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                If (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso
                    (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
                    (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso
                    (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso
                    (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
                    Return Nothing
                End If
            End If
        End If
        Dim dupheight As Double = 0
        Dim ddownHeight As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, dupheight, ddownHeight)
        ' A non-zero limit changes the wall top used for crossing, e.g. limit 3000 with bottom
        ' -500 gives top 2500; with bottom 0 and top 4000 the top is capped at 3000.
        If limitDownHeight <> 0 Then
            If ddownHeight < 0 Then
                dupheight = limitDownHeight + ddownHeight
            ElseIf dupheight > limitDownHeight Then
                dupheight = limitDownHeight
            End If
        End If
        Dim colLevelGraphy As Collection = Nothing
        ' colLevelGraphy is replaced for each side line, so the returned collection is the one
        ' built for the last side line, while the area totals build up across all of them.
        For Each sideLine As GraphicsBlock In colDTSideLineObj
            Dim colFloorHoleLevelGraphy As Collection = Nothing
            ' Also fills colFloorHoleLevelGraphy, which is used after the main groups to subtract
            ' hole amounts for this side line.
            colLevelGraphy = GetLevelLineGraphy(wall, False, True, xs, sideLine, poleWallGirderLineParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, Nothing, colFloorHoleLevelGraphy, colCrossYZQ, colCrossYZB, colCrossYZZ, colCrossYZL)
            GetDTPoleLineGraphyParam(wall, sideLine, colCrossPole, colCrossWallParam, colLevelGraphy)
            ' Gives groups of entries ordered by elevation; each non-empty group is reduced
            ' against the side line by GetOrderObjParamWithoutRepeat into OverObjClass items.
            Dim colOrderGraphy As Collection = OrderAreaGraphysByElevation1(colLevelGraphy)
            If colOrderGraphy IsNot Nothing Then
                For Each colItem As Collection In colOrderGraphy
                    If colItem.Count <> 0 Then
                        Dim colParam As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(sideLine, colItem, colParam)
                        If colParam IsNot Nothing AndAlso colParam.Count > 0 Then
                            For Each overObj As OverObjClass In colParam
                                ' Entries without an element id or shape are skipped, since both
                                ' the class lookup and the length need them.
                                If overObj.id <> 0 AndAlso overObj.obj IsNot Nothing Then
                                    Dim className As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, "")
                                    Dim crossHeight As Integer = 0
                                    ' The wall band's bottom is raised by AreaCGCondition for this
                                    ' test, and crossHeight as set by IsCross multiplies the
                                    ' item's length, so each total is length times height.
                                    If IsCross(CInt(dupheight), CInt(ddownHeight + AreaCGCondition), overObj.upHeight, overObj.downHeight, crossHeight) Then
                                        ' The class name picks which ByRef total gets the amount;
                                        ' items matching none of the branches still pass the
                                        ' crossing test and are recorded in col3DCheckId.
                                        If className = "" OrElse className = "" OrElse className = "" OrElse className = "" Then
                                            Dim componentGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, m_doc.GetElement(New ElementId(overObj.id)))
                                            ' A girder whose own line is parallel to the side line
                                            ' adds no area here and is not recorded.
                                            If componentGraphy IsNot Nothing AndAlso LayerObjectClass.IsParallelObj(componentGraphy, sideLine) Then
                                                Continue For
                                            End If
                                            dtGirderArea = dtGirderArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf className = "" Then
                                            yzzArea = yzzArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf className = "" Then
                                            yzlArea = yzlArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf className = "" Then
                                            yzbArea = yzbArea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf className = "" Then
                                            yzqarea = yzqarea + overObj.obj.CalcLen() * crossHeight
                                        ElseIf className = "" Then
                                            ' When the item's band is taller than 1000, the
                                            ' floor's type thickness is used as the height instead
                                            ' of the crossing height.
                                            If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                                crossHeight = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id))))
                                            End If
                                            dtFloorArea = dtFloorArea + overObj.obj.CalcLen() * crossHeight
                                        End If
                                        ' Ids are kept as string keys; the Contains check stops
                                        ' Add from throwing on a duplicate key when the same
                                        ' element crosses several side lines.
                                        If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                                            col3DCheckId.Add(overObj.id, overObj.id.ToString())
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            ' Hole entries go through the same grouping and repeat removal as the main entries.
            Dim colOrderHoleGraphy As Collection = OrderAreaGraphysByElevation1(colFloorHoleLevelGraphy)
            If colOrderHoleGraphy IsNot Nothing Then
                For Each colHoleItem As Collection In colOrderHoleGraphy
                    If colHoleItem.Count <> 0 Then
                        Dim colHoleParam As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(sideLine, colHoleItem, colHoleParam)
                        If colHoleParam IsNot Nothing AndAlso colHoleParam.Count > 0 Then
                            For Each holeObj As OverObjClass In colHoleParam
                                If holeObj.id <> 0 Then
                                    Dim holeClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(holeObj.id)), m_doc, "")
                                    Dim holeCrossHeight As Integer = 0
                                    ' Holes use the wall band without AreaCGCondition and count
                                    ' only for the matching class name.
                                    If IsCross(CInt(dupheight), CInt(ddownHeight), holeObj.upHeight, holeObj.downHeight, holeCrossHeight) AndAlso holeClassName = "" Then
                                        If Abs(holeObj.upHeight - holeObj.downHeight) > 1000 Then
                                            holeCrossHeight = CInt(MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(holeObj.id))))
                                        End If
                                        ' Hole amounts are subtracted from the floor total, with
                                        ' the same 1000 height rule used when they were added.
                                        dtFloorArea = dtFloorArea - holeObj.obj.CalcLen() * holeCrossHeight
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
        Return colLevelGraphy
    End Function
#End Region

End Class
