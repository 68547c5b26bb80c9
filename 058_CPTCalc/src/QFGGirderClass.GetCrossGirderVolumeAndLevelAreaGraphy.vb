' Works out how much of a Revit girder's volume is shared with the elements that meet it.
' GetCrossGirderVolume builds the girder's plan footprint and its absolute bottom and top
' elevations. It then gathers footprint and elevation-band records for crossing, side and end
' girders and for ready-made pole-wall pieces, groups them by elevation, and passes each group
' through an overlay step. Each overlap piece whose band meets the girder's band is sorted by
' component class name: girder-type pieces add to the returned volume and to the caller's
' BottomAreas/Heights arrays, and two pole-wall class names feed GZZvol and boardVol. Both methods
' use the shared m_doc and m_app, and GetLevelAreaGraphy also reads curEle and CurGraphy.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.OverlayClass
Imports CadLib
Imports CptLib
Imports GraphicsMathLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 计算与当前梁相交的梁的重叠体积，同时累计构造柱和板的重叠体积
    ''' </summary>
    Public Function GetCrossGirderVolume(ByVal elem As Element, ByVal colCrossGirder As Collection, ByVal colCrossBoard As Collection, ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection, ByVal colSideGirder As Collection, _
                                         ByVal poleWallAreaGraphyParam As Collection, ByRef BottomAreas() As Double, ByRef Heights() As Double, ByRef GZZvol As Double, ByRef boardVol As Double, ByRef col3DCheckId As Collection) As Double
        ' With nothing at all to overlap against, the result is zero and none of the ByRef outputs
        ' (BottomAreas, Heights, GZZvol, boardVol, col3DCheckId) are touched.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) AndAlso _
           (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso (poleWallAreaGraphyParam Is Nothing OrElse poleWallAreaGraphyParam.Count = 0) Then
            Return 0
        End If

        ' The plan footprint of the current girder is the base shape for every overlap; if it
        ' cannot be built, the whole calculation returns 0 and leaves the outputs unchanged.
        Dim areaGraphy As GraphicsBlock = ConstructGirderAreaObj(elem)
        If areaGraphy Is Nothing Then
            Return 0
        End If

        Dim curGirderUpHeight As Double = 0
        Dim curGirderDownHeight As Double = 0
        ' Absolute bottom and top elevations of the current girder; every neighbour's elevation
        ' band is later compared with this band through IsCross.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, curGirderDownHeight, curGirderUpHeight)

        Dim girderIdroomDatas As New Collection
        ' Each class-name set uses the name as both item and key, so membership can be tested by
        ' name; if two table entries held the same string, Collection.Add would throw on the
        ' duplicate key.
        girderIdroomDatas.Add(g_strGirderAreaRoomDataType(6850), g_strGirderAreaRoomDataType(6850))
        girderIdroomDatas.Add(g_strGirderAreaRoomDataType(6860), g_strGirderAreaRoomDataType(6860))
        girderIdroomDatas.Add(g_strGirderAreaRoomDataType(4468), g_strGirderAreaRoomDataType(4468))
        girderIdroomDatas.Add(g_strGirderAreaRoomDataType(4478), g_strGirderAreaRoomDataType(4478))
        Dim boardIdroomDatas As New Collection
        boardIdroomDatas.Add(g_strBoardAreaRoomDataType(3206), g_strBoardAreaRoomDataType(3206))
        boardIdroomDatas.Add(g_strBoardAreaRoomDataType(6780), g_strBoardAreaRoomDataType(6780))
        boardIdroomDatas.Add(g_strBoardAreaRoomDataType(6788), g_strBoardAreaRoomDataType(6788))
        boardIdroomDatas.Add(g_strBoardAreaRoomDataType(6798), g_strBoardAreaRoomDataType(6798))

        Dim GZZIdroomData As New Collection
        GZZIdroomData.Add(g_strPoleWallAreaRoomDataType(3334), g_strPoleWallAreaRoomDataType(3334))

        Dim YBIdroomData As New Collection
        YBIdroomData.Add(g_strPoleWallAreaRoomDataType(13868), g_strPoleWallAreaRoomDataType(13868))
        YBIdroomData.Add(g_strPoleWallAreaRoomDataType(3178), g_strPoleWallAreaRoomDataType(3178))

        Dim jyqIdroomData As New Collection
        jyqIdroomData.Add(g_strPoleWallAreaRoomDataType(13876), g_strPoleWallAreaRoomDataType(13876))
        jyqIdroomData.Add(g_strPoleWallAreaRoomDataType(6896), g_strPoleWallAreaRoomDataType(6896))

        ' Collects one LevelAreaGraphy record (footprint, up/down height, element) per
        ' neighbouring element that overlaps the girder in plan and in elevation.
        Dim colLevelAreaGraphy1 As Collection = GetLevelAreaGraphy(elem, False, False, areaGraphy, poleWallAreaGraphyParam, colCrossGirder, colCrossBoard, Nothing, Nothing, colEndGirder0, colEndGirder1, colSideGirder)
        ' The records are regrouped by elevation into a collection of collections, and the loop
        ' below handles one group at a time.
        Dim colLevelAreaGraphys As Collection = OrderAreaGraphysByElevation(colLevelAreaGraphy1)
        Dim girderGzzQfVol As Double = 0
        If colLevelAreaGraphys IsNot Nothing AndAlso colLevelAreaGraphys.Count > 0 Then
            ' The current girder is wrapped as the upper object of the overlay, carrying its
            ' footprint, elevation band and integer element id.
            Dim upOverObj As New OverObjClass
            upOverObj.obj = areaGraphy
            upOverObj.upHeight = curGirderUpHeight
            upOverObj.downHeight = curGirderDownHeight
            upOverObj.id = elem.Id.IntegerValue

            Dim judge As New Judgement()
            ' Maps an element id string to that element's index in Heights and BottomAreas, so a
            ' second overlap piece from the same element adds height instead of opening a new
            ' slot.
            Dim col_GirderBottomId As New Collection

            For Each colLevelAreaGraphy As Collection In colLevelAreaGraphys
                '2 获得不在叠合判断中的数据集
                If colLevelAreaGraphy.Count = 0 Then
                    Continue For
                End If
                '3 获得叠合判断中的梁
                Dim colOverlayObj As New Collection
                ' Each record in the group is turned into an OverObjClass so the overlay routine
                ' gets shapes, heights and ids in one form.
                For Each jObj In colLevelAreaGraphy
                    Dim lineGraphyObj As LevelAreaGraphy = CType(jObj, LevelAreaGraphy)
                    Dim overObj As New OverObjClass
                    overObj.obj = lineGraphyObj.areaGraphy
                    overObj.upHeight = lineGraphyObj.upheight
                    overObj.downHeight = lineGraphyObj.downheight
                    overObj.id = lineGraphyObj.elem.Id.IntegerValue
                    colOverlayObj.Add(overObj)
                Next
                '5 叠合判断
                Dim areaGraphys As Collection = Nothing
                ' The overlay compares the girder with this group's objects using the class-name
                ' sets and returns, through areaGraphys, OverObjClass pieces whose obj, heights
                ' and id are read below.
                GetOverObjWithoutRepeat(upOverObj, girderIdroomDatas, boardIdroomDatas, GZZIdroomData, YBIdroomData, jyqIdroomData, colOverlayObj, areaGraphys)

                '6 对叠合判断后的数据集进行分析
                If Not areaGraphys Is Nothing AndAlso areaGraphys.Count > 0 Then
                    For j As Integer = 1 To areaGraphys.Count
                        Dim ojClass As OverObjClass = CType(areaGraphys(j), OverObjClass)
                        ' Pieces with id 0 have no element behind them and are skipped before any
                        ' document lookup.
                        If Not IsDBNull(ojClass.id) AndAlso ojClass.id <> 0 Then
                            ' The component class name decides which accumulator a piece feeds; an
                            ' empty name makes the check below fail, so the piece is ignored
                            ' entirely.
                            Dim CName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ojClass.id)), m_doc, "DISTINGUISHSPECIALBEAM")
                            Dim curVol As Integer = 0
                            ' Heights are rounded to integers for IsCross, which fills curVol; the
                            ' code uses curVol as the vertical extent of the overlap, multiplying
                            ' it by an area and storing it in Heights.
                            If IsCross(CInt(curGirderUpHeight), CInt(curGirderDownHeight), ojClass.upHeight, ojClass.downHeight, curVol) AndAlso CName <> "" Then
                                ' Main girders, QF girders and CT pieces all count toward the
                                ' returned girder overlap volume.
                                If judge.IsMainGirder(CName) OrElse judge.IsQFGirder(CName) OrElse judge.IsCT(CName) Then
                                    Dim Area As Double = ojClass.obj.CalcArea
                                    ' A zero-area piece jumps past all accumulation and past the
                                    ' col3DCheckId registration, so it leaves no trace in any
                                    ' output.
                                    If Area = 0 Then GoTo ELeech_exit_loop

                                    ' Area is divided by 1000×1000 and height by 1000; for
                                    ' example, area 200000 and curVol 300 add 0.2 × 0.3 = 0.06.
                                    girderGzzQfVol += Area / 1000 / 1000 * curVol / 1000

                                    ' A repeat id only increases that element's Heights entry; its
                                    ' BottomAreas entry keeps the area from the first piece seen.
                                    If col_GirderBottomId.Contains(ojClass.id.ToString) Then
                                        Heights(col_GirderBottomId(ojClass.id.ToString)) += curVol
                                    Else
                                        ' BottomAreas and Heights grow by one slot in step, so the
                                        ' same index refers to the same element in both arrays.
                                        If BottomAreas Is Nothing Then
                                            ReDim BottomAreas(0)
                                        Else
                                            ReDim Preserve BottomAreas(UBound(BottomAreas) + 1)
                                        End If
                                        BottomAreas(UBound(BottomAreas)) = Area

                                        If Heights Is Nothing Then
                                            ReDim Heights(0)
                                        Else
                                            ReDim Preserve Heights(UBound(Heights) + 1)
                                        End If
                                        Heights(UBound(Heights)) = curVol
                                        ' The stored value is the new slot's index, which starts
                                        ' at 0 when the arrays arrive as Nothing, or continues
                                        ' after the caller's existing entries.
                                        col_GirderBottomId.Add(UBound(Heights), ojClass.id.ToString)
                                    End If
                                ElseIf CName = g_strPoleWallAreaRoomDataType(3334) Then
                                    ' GZZvol gets the raw area times curVol with no unit scaling,
                                    ' unlike the returned girder volume.
                                    GZZvol = GZZvol + ojClass.obj.CalcArea * curVol
                                ElseIf CName = g_strPoleWallAreaRoomDataType(3796) Then
                                    ' boardVol is accumulated the same unscaled way, for the
                                    ' second pole-wall class name.
                                    boardVol = boardVol + ojClass.obj.CalcArea * curVol
                                End If


                                ' Every crossing piece with a non-empty class name is recorded
                                ' once by id, whichever accumulator it fed; col3DCheckId must
                                ' already exist because it is used without a null check.
                                If col3DCheckId.Contains(ojClass.id.ToString) = False Then
                                    col3DCheckId.Add(ojClass.id, ojClass.id.ToString)
                                End If

                            End If
ELeech_exit_loop:

                        End If
                    Next
                End If
            Next

        End If

        ' Only girder-type overlaps make up the return value; the other results reach the caller
        ' through the ByRef arguments.
        Return girderGzzQfVol
    End Function

    ''' <summary>
    ''' 得到每层和构件相交的面
    ''' </summary>
    ''' <param name="elem">剖面梁</param>
    Private Function GetLevelAreaGraphy(ByVal elem As Element, ByVal isBottom As Boolean, ByVal isTop As Boolean, areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, _
                                        colCrossGirder As Collection, colEndGirder0 As Collection, colEndGirder1 As Collection, colSideGirder As Collection) As Collection
        Dim colLevelAreaGraphy As New Collection
        ' With no neighbours and no pole-wall pieces, an empty collection is returned, never
        ' Nothing, so callers can read Count directly.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) AndAlso _
           (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) Then
            Return colLevelAreaGraphy
        End If
        Dim curGirderUpHeight As Double = 0
        Dim curGirderDownHeight As Double = 0
        ' The current girder's absolute band, used as the reference for every IsCross test and for
        ' aligning neighbours' tops.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, curGirderDownHeight, curGirderUpHeight)


        Dim elemDownHeight As Integer = 0
        Dim elemUpHeight As Integer = 0
        ' The first value returned here is the threshold that end girders must exceed before they
        ' are considered.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, elemDownHeight, elemUpHeight, m_app)

        ' Plan overlap is always tested against this freshly built footprint of elem.
        Dim areaGraphy1 As GraphicsBlock = ConstructGirderAreaObj(elem)
        If areaGraphy1 Is Nothing Then
            Return colLevelAreaGraphy
        End If

        '2 和剖面梁相交的梁
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            ' Crossing girders are kept only if they overlap elem both in elevation and in plan.
            For Each sItem As Element In colCrossGirder

                Dim UpHeight As Integer = 0
                Dim DownHeight As Integer = 0

                Dim girderCurveGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, sItem)
                If girderCurveGraphy Is Nothing Then
                    Continue For
                End If
                '3 获得截面梁的截面
                If Math.Abs(GriderClass.GetGirderXS(girderCurveGraphy, sItem) - 1) < 0.0001 Then

                    ' When GetGirderXS is 1 within 0.0001, the neighbour's stored absolute bottom
                    ' and top are used as they are.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, sItem, DownHeight, UpHeight)
                Else
                    ' Otherwise the band is centred on the bounding-box midpoint, which is
                    ' converted from Revit's internal feet to millimetres by 304.8.
                    Dim boundBox As BoundingBoxXYZ = sItem.BoundingBox(m_doc.GetElement(sItem.OwnerViewId))
                    Dim fMaxElevation As Double = boundBox.Max.Z * 304.8
                    Dim fMinElevation As Double = boundBox.Min.Z * 304.8
                    Dim fMiddleElev As Double = (fMaxElevation + fMinElevation) / 2

                    Dim CutHeight As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, sItem, CutHeight, 0, m_app)

                    ' Example: box Z from 10 ft to 11 ft gives 3048 and 3352.8 mm, so the midpoint
                    ' is 3200.4; with CutHeight 600 the band becomes 3500 over 2900 after CInt
                    ' rounding.
                    UpHeight = CInt(fMiddleElev + CutHeight / 2)
                    DownHeight = CInt(fMiddleElev - CutHeight / 2)

                    ' The band is shifted so its top equals the current girder's top while its
                    ' height is kept; with a current top of 3600, the 3500/2900 band becomes
                    ' 3600/3000.
                    Dim delta As Double = curGirderUpHeight - UpHeight
                    UpHeight = CInt(UpHeight + delta)
                    DownHeight = CInt(DownHeight + delta)
                End If
                Dim iCrossVolume As Integer = 0
                If IsCross(CInt(curGirderUpHeight), CInt(curGirderDownHeight), UpHeight, DownHeight, iCrossVolume) Then
                    If isBottom Then
                        ' In bottom mode, a neighbour whose bottom sits at least 1 above the
                        ' current bottom is dropped; differences under 1 count as flush.
                        If DownHeight > curGirderDownHeight AndAlso Math.Abs(DownHeight - curGirderDownHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If
                    If isTop Then
                        ' In top mode, a neighbour whose top sits at least 1 below the current top
                        ' is dropped in the same way.
                        If UpHeight < curGirderUpHeight AndAlso Math.Abs(UpHeight - curGirderUpHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If

                    Dim cgObj As GraphicsBlock = ConstructGirderAreaObj(sItem)
                    ' The neighbour's own footprint must overlap elem's footprint in plan before a
                    ' record is added.
                    If Not cgObj Is Nothing AndAlso IsOverGraphy(areaGraphy1, cgObj) Then
                        Dim vCrossSectionInfo As New LevelAreaGraphy
                        vCrossSectionInfo.areaGraphy = cgObj
                        vCrossSectionInfo.upHeight = UpHeight
                        vCrossSectionInfo.downHeight = DownHeight
                        vCrossSectionInfo.elem = sItem
                        colLevelAreaGraphy.Add(vCrossSectionInfo)
                    End If
                End If
            Next
        End If


        '3 相邻的梁,这个时候 需要先获得相邻的梁的剖面所在的标高
        If colSideGirder IsNot Nothing AndAlso colSideGirder.Count > 0 Then
            For Each itembeam As Element In colSideGirder
                ' Side girders skip elem itself and any girder with a lower id, so from each pair
                ' of side girders only the lower-id one adds the other as a record.
                If itembeam.Id = elem.Id Then
                    Continue For
                End If
                If itembeam.Id.IntegerValue < elem.Id.IntegerValue Then
                    Continue For
                End If

                Dim UpHeight As Integer = 0
                Dim DownHeight As Integer = 0

                Dim itemBeamGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, itembeam)
                Dim colAllBeam As New Collection
                ' The other side girders plus curEle are passed as context so
                ' ConstructQFGGirderLocationGraphy can reshape this girder's location geometry
                ' against its neighbours.
                For Each itemBeamSub As Element In colSideGirder
                    If itemBeamSub.Id.IntegerValue <> itembeam.Id.IntegerValue Then
                        colAllBeam.Add(itemBeamSub)
                    End If
                Next
                colAllBeam.Add(curEle)
                ' A Nothing result here makes the loop skip this girder before any height is
                ' computed.
                itemBeamGraphy = GirderBase.ConstructQFGGirderLocationGraphy(itembeam, itemBeamGraphy, colAllBeam, Nothing)

                If itemBeamGraphy Is Nothing Then
                    Continue For
                End If
                '3 获得截面梁的截面
                If Math.Abs(GriderClass.GetGirderXS(itemBeamGraphy, itembeam) - 1) < 0.0001 Then

                    ' The same two ways of getting the band are used for side girders as for
                    ' crossing girders, including the top alignment.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, itembeam, DownHeight, UpHeight)
                Else
                    Dim boundBox As BoundingBoxXYZ = itembeam.BoundingBox(m_doc.GetElement(itembeam.OwnerViewId))
                    Dim fMaxElevation As Double = boundBox.Max.Z * 304.8
                    Dim fMinElevation As Double = boundBox.Min.Z * 304.8
                    Dim fMiddleElev As Double = (fMaxElevation + fMinElevation) / 2

                    Dim CutHeight As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, itembeam, CutHeight, 0, m_app)

                    UpHeight = CInt(fMiddleElev + CutHeight / 2)
                    DownHeight = CInt(fMiddleElev - CutHeight / 2)

                    Dim delta As Double = curGirderUpHeight - UpHeight
                    UpHeight = CInt(UpHeight + delta)
                    DownHeight = CInt(DownHeight + delta)
                End If

                Dim iCrossVolume As Integer = 0
                If IsCross(CInt(curGirderUpHeight), CInt(curGirderDownHeight), UpHeight, DownHeight, iCrossVolume) Then
                    If isBottom Then
                        If DownHeight > curGirderDownHeight AndAlso Math.Abs(DownHeight - curGirderDownHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If
                    If isTop Then
                        If UpHeight < curGirderUpHeight AndAlso Math.Abs(UpHeight - curGirderUpHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If
                    Dim HalfHeight As Double = 0
                    Dim DifferHeight As Double = 0
                    ' Only the second value returned here is used: half of it, rounded, is passed
                    ' to GetAreaObj to build the footprint from the adjusted location geometry.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, itembeam, DifferHeight, HalfHeight, Nothing)

                    Dim cgObj As GraphicsBlock = GetAreaObj(itemBeamGraphy, CInt(HalfHeight / 2))
                    If Not cgObj Is Nothing AndAlso IsOverGraphy(areaGraphy1, cgObj) Then
                        Dim vCrossSectionInfo As New LevelAreaGraphy
                        vCrossSectionInfo.areaGraphy = cgObj
                        vCrossSectionInfo.upHeight = UpHeight
                        vCrossSectionInfo.downHeight = DownHeight
                        vCrossSectionInfo.elem = itembeam
                        colLevelAreaGraphy.Add(vCrossSectionInfo)
                    End If
                End If
            Next

        End If

        '4 和剖面相交的梁
        Dim colEndGirder As New Collection
        ' Each end collection is used only when it holds exactly one element; the Count > 0 test
        ' is implied by Count = 1.
        If colEndGirder0 IsNot Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            Dim bItem As Element = CType(colEndGirder0.Item(1), Element)
            Dim biGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, bItem)
            ' An end girder lying parallel to the current girder's geometry is not treated as
            ' meeting its end.
            If LayerObjectClass.IsParallelObj(biGraphy, CurGraphy) = False Then
                Dim RightUpHeight As Integer = 0
                Dim RightDownHeight As Integer = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, bItem, RightUpHeight, RightDownHeight, m_app)
                ' The end girder is kept only when the first value GetGriderHeight returns for it
                ' exceeds elem's matching first value.
                If RightUpHeight > elemDownHeight Then
                    colEndGirder.Add(bItem)
                End If
            End If
        End If
        If colEndGirder1 IsNot Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            Dim bItem As Element = CType(colEndGirder1.Item(1), Element)
            Dim biGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, bItem)
            If LayerObjectClass.IsParallelObj(biGraphy, CurGraphy) = False Then
                Dim RightUpHeight As Integer = 0
                Dim RightDownHeight As Integer = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, bItem, RightUpHeight, RightDownHeight, m_app)
                If RightUpHeight > elemDownHeight Then
                    colEndGirder.Add(bItem)
                End If
            End If
        End If

        ' End girders go through the same self check, band derivation and top/bottom filters as
        ' crossing girders.
        If colEndGirder.Count > 0 Then
            For Each sItem As Element In colEndGirder
                If sItem.Id = elem.Id Then
                    Continue For
                End If
                Dim UpHeight As Integer = 0
                Dim DownHeight As Integer = 0
                Dim girderCurveGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, sItem)
                If girderCurveGraphy Is Nothing Then
                    Continue For
                End If
                '3 获得截面梁的截面
                If Math.Abs(GriderClass.GetGirderXS(girderCurveGraphy, sItem) - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, sItem, DownHeight, UpHeight)
                Else
                    Dim boundBox As BoundingBoxXYZ = sItem.BoundingBox(m_doc.GetElement(sItem.OwnerViewId))
                    Dim fMaxElevation As Double = boundBox.Max.Z * 304.8
                    Dim fMinElevation As Double = boundBox.Min.Z * 304.8
                    Dim fMiddleElev As Double = (fMaxElevation + fMinElevation) / 2

                    Dim CutHeight As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, sItem, CutHeight, 0, m_app)

                    UpHeight = CInt(fMiddleElev + CutHeight / 2)
                    DownHeight = CInt(fMiddleElev - CutHeight / 2)

                    Dim delta As Double = curGirderUpHeight - UpHeight
                    UpHeight = CInt(UpHeight + delta)
                    DownHeight = CInt(DownHeight + delta)
                End If

                Dim iCrossVolume As Integer = 0

                If IsCross(CInt(curGirderUpHeight), CInt(curGirderDownHeight), UpHeight, DownHeight, iCrossVolume) Then
                    If isBottom Then
                        If DownHeight > curGirderDownHeight AndAlso Math.Abs(DownHeight - curGirderDownHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If
                    If isTop Then
                        If UpHeight < curGirderUpHeight AndAlso Math.Abs(UpHeight - curGirderUpHeight) >= 1.0 Then
                            Continue For
                        End If
                    End If

                    Dim cgObj As GraphicsBlock = ConstructGirderAreaObj(sItem)
                    ' Plan overlap for end girders is tested with IsOverGraphy1, not the
                    ' IsOverGraphy used for crossing and side girders.
                    If Not cgObj Is Nothing AndAlso IsOverGraphy1(areaGraphy1, cgObj) Then
                        Dim vCrossSectionInfo As New LevelAreaGraphy
                        vCrossSectionInfo.areaGraphy = cgObj
                        vCrossSectionInfo.upHeight = UpHeight
                        vCrossSectionInfo.downHeight = DownHeight
                        vCrossSectionInfo.elem = sItem
                        colLevelAreaGraphy.Add(vCrossSectionInfo)
                    End If
                End If
            Next
        End If

        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Pole-wall pieces are copied in as they are, with no elevation or plan filtering;
            ' their element is looked up again from the stored id.
            For Each SP As OverObjClass In poleWallGirderAreaParam
                Dim vCrossSectionInfo As New LevelAreaGraphy
                vCrossSectionInfo.areaGraphy = SP.obj
                vCrossSectionInfo.upHeight = SP.upHeight
                vCrossSectionInfo.downHeight = SP.downHeight
                vCrossSectionInfo.elem = m_doc.GetElement(New ElementId(SP.id))
                colLevelAreaGraphy.Add(vCrossSectionInfo)
            Next
        End If
        ' Records come back in the order crossing, side, end, then pole-wall pieces; regrouping by
        ' elevation is left to the caller.
        Return colLevelAreaGraphy

    End Function
End Class
