' Collects, for one element's plan outline, the overlap pieces cut from it by crossing girders, CT
' members, boards, side girders, end girders, walls, and door, window, opening or JLZ members.
' Each piece is tagged with the crossing element and an upper and lower height. Each category
' follows the same path: read the other element's heights, keep it when IsCross accepts the height
' bands, build a plan area for it, intersect that area with lineGraphy through
' OverlayClass.GetOverObj1Graphy, and wrap each resulting piece in a LevelLineGraphy. Most pieces
' are also pushed into the caller's poleWallGirderAreaParam as OverObjClass entries. A final pass
' re-intersects every entry of that collection with lineGraphy, so entries gathered by earlier
' calls also contribute.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices

Imports CADLib
Imports CptLib
Imports CommonLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns a Collection of LevelLineGraphy records. poleWallGirderAreaParam is ByRef and is
    ''' both read and appended to, so it must be an instance whenever any crossing piece is found,
    ''' and the caller sees the added entries afterwards.
    ''' </summary>
    Private Function GetLevelLineGraphy(elem As Element, xs As Double, lineGraphy As CadLib.GraphicsBlock, ByRef poleWallGirderAreaParam As Collection _
                                        , colCrossGirder As Collection, colCrossCT As Collection, colCrossBoard As Collection _
                                        , colCrossQWall As Collection, colCrossMCD As Collection _
                                        , colEndGirder0 As Collection, colEndGirder1 As Collection, colSideGirder As Collection) As Collection
        ' Without the element's outline nothing can be intersected, so an empty collection is
        ' returned instead of Nothing, and callers can always iterate the result.
        If lineGraphy Is Nothing Then Return New Collection
        ' Leaves early only when every candidate source is Nothing or empty, including the
        ' poleWallGirderAreaParam entries gathered before; one non-empty source is enough to
        ' continue.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colEndGirder0 Is Nothing OrElse colEndGirder0.Count = 0) _
            AndAlso (colEndGirder1 Is Nothing OrElse colEndGirder1.Count = 0) AndAlso (colCrossCT Is Nothing OrElse colCrossCT.Count = 0) AndAlso (colSideGirder Is Nothing OrElse colSideGirder.Count = 0) _
            AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) _
            AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) AndAlso (colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then Return New Collection
        ' Receives the records from every category in processing order.
        Dim retCol As New Collection

        Dim downHeight As Double = 0
        Dim upHeight As Double = 0
        ' Absolute height band of the current element; downHeight is also the level that tilted
        ' members are shifted to further down.
        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, upHeight, downHeight)

        Dim girderUpHeight As Integer = 0
        Dim girderDownHeight As Integer = 0
        ' girderUpHeight is used only later, as the threshold an end girder's height must exceed
        ' before it counts as an extension target.
        Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderUpHeight, girderDownHeight, m_app)

        ' Plan area of the current element, used only in the wall step to decide whether pieces
        ' lying on a wall's own path are dropped.
        Dim areaLineGraphy As CadLib.GraphicsBlock = ConstructGirderAreaObj(elem)

        '相交的梁
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each pGirder As Element In colCrossGirder
                Dim girderUpheight1 As Integer = 0
                Dim girderDownheight1 As Integer = 0
                ' Location graphy of the crossing girder; a girder without one is skipped before
                ' any height is read.
                Dim lineGraphy1 As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pGirder)
                If lineGraphy1 Is Nothing Then Continue For
                ' A GetGirderXS value of 1, within 0.0001, takes the absolute heights directly;
                ' any other value takes the bounding-box route below.
                If Math.Abs(GriderClass.GetGirderXS(lineGraphy1, pGirder) - 1) < 0.0001 Then
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, pGirder, girderDownheight1, girderUpheight1)
                Else
                    ' The box is measured in the girder's owner view; Revit reports Z in feet, and
                    ' 304.8 turns feet into millimetres.
                    Dim loca As BoundingBoxXYZ = pGirder.BoundingBox(m_doc.GetElement(pGirder.OwnerViewId))

                    Dim maxHeight As Double = loca.Max.Z * 304.8
                    Dim minHeight As Double = loca.Min.Z * 304.8

                    Dim midHeight As Double = (maxHeight + minHeight) / 2

                    '梁高度

                    Dim pGirderXs As Integer = 0
                    ' Only the first output of GetGriderHeight is kept here, as the girder depth
                    ' pGirderXs.
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, pGirderXs, Nothing, m_app)

                    ' The band is centred on midHeight and stored in Integer variables, so both
                    ' ends are rounded to whole units.
                    girderUpheight1 = midHeight + pGirderXs / 2
                    girderDownheight1 = midHeight - pGirderXs / 2
                    ' Shifts the band so that its top sits at the current element's bottom while
                    ' its depth is kept. Example: midHeight 3000 and depth 600 give 3300 and 2700;
                    ' with downHeight 2800, moveHeight is -500, giving 2800 and 2200.
                    Dim moveHeight As Double = downHeight - girderUpheight1
                    girderUpheight1 += moveHeight
                    girderDownheight1 += moveHeight
                End If

                ' Only girders whose band passes IsCross against the current element's band go on
                ' to plan intersection.
                If IsCross(downHeight, upHeight, girderUpheight1, girderDownheight1) Then
                    '--------------------------取梁范围线-----------
                    Dim girderLineGraphy1 As CadLib.GraphicsBlock = ConstructGirderAreaObj(pGirder)
                    ' A girder whose area cannot be built is skipped without adding records.
                    If girderLineGraphy1 Is Nothing Then Continue For
                    '求梁的区域框与板进行交集
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    ' overObjGraphyCols receives the pieces of lineGraphy covered by the girder
                    ' area; Nothing means no overlap.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderLineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                        Dim lineLevel As LevelLineGraphy = Nothing
                        ' Each piece becomes its own record, so one girder can add several entries
                        ' to both retCol and poleWallGirderAreaParam.
                        lineLevel.lineGraphy = overObjGraphy
                        lineLevel.upheight = girderUpheight1
                        lineLevel.downheight = girderDownheight1
                        lineLevel.elem = pGirder
                        retCol.Add(lineLevel)
                        ' The converted entry stays in the shared collection and is visited again
                        ' by the final pass at the end of this method.
                        poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)

                    Next
                End If
            Next
        End If
        '相交的次梁
        If Not colCrossCT Is Nothing AndAlso colCrossCT.Count > 0 Then
            ' CT members follow the crossing-girder steps exactly: the same GetGirderXS test, the
            ' same height shift, the same area construction and the same record layout.
            For Each pCT As Element In colCrossCT
                Dim ctUpheight1 As Integer = 0
                Dim ctDownheight1 As Integer = 0
                Dim lineGraphy1 As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pCT)
                If lineGraphy1 Is Nothing Then Continue For
                ' When the value equals 1, the absolute heights are used unchanged; otherwise the
                ' bounding box of the owner view supplies the centre.
                If Math.Abs(GriderClass.GetGirderXS(lineGraphy1, pCT) - 1) < 0.0001 Then
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, pCT, ctDownheight1, ctUpheight1)
                Else
                    Dim loca As BoundingBoxXYZ = pCT.BoundingBox(m_doc.GetElement(pCT.OwnerViewId))

                    Dim maxHeight As Double = loca.Max.Z * 304.8
                    Dim minHeight As Double = loca.Min.Z * 304.8

                    Dim midHeight As Double = (maxHeight + minHeight) / 2

                    '梁高度

                    Dim ctXs As Integer = 0
                    ' The first output again serves as the depth that is split evenly above and
                    ' below the box centre.
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, pCT, ctXs, Nothing, m_app)

                    ctUpheight1 = midHeight + ctXs / 2
                    ctDownheight1 = midHeight - ctXs / 2
                    ' The same shift as for girders: the top ends at downHeight and the bottom one
                    ' depth below it.
                    Dim moveHeight As Double = downHeight - ctUpheight1
                    ctUpheight1 += moveHeight
                    ctDownheight1 += moveHeight
                End If

                If IsCross(downHeight, upHeight, ctUpheight1, ctDownheight1) Then
                    ' CT members reuse ConstructGirderAreaObj, so their plan area is built the
                    ' same way as a girder's.
                    Dim ctLineGraphy1 As CadLib.GraphicsBlock = ConstructGirderAreaObj(pCT)
                    If ctLineGraphy1 Is Nothing Then Continue For
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, ctLineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                        Dim lineLevel As LevelLineGraphy = Nothing
                        lineLevel.lineGraphy = overObjGraphy
                        lineLevel.upheight = ctUpheight1
                        lineLevel.downheight = ctDownheight1
                        lineLevel.elem = pCT
                        retCol.Add(lineLevel)
                        poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)
                    Next
                End If
            Next
        End If

        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            ' Boards are matched by the absolute height band of the board itself, with no shift
            ' applied.
            For Each cBoard As Element In colCrossBoard
                If Not TypeOf (cBoard) Is FamilyInstance Then
                    ' Boards that are not family instances get GetBoardXS called before their
                    ' heights are read.
                    BoardClass.GetBoardXS(cBoard.Document, m_app, cBoard, False)
                End If
                Dim boardHeight As Integer = 0
                Dim boardDownheight As Integer = 0

                ' Board heights come from GetBoardAbsoluteUDHeight; boardHeight is the upper value
                ' and is stored as upheight.
                Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, cBoard, boardHeight, boardDownheight)

                If IsCross(downHeight, upHeight, boardHeight, boardDownheight) Then
                    ' The board's bottom area, not a girder-style area, is intersected with
                    ' lineGraphy.
                    Dim lineGraphy1 As CadLib.GraphicsBlock = GetBoardBottomAreaObj(cBoard)
                    If lineGraphy1 Is Nothing Then Continue For
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                        Dim lineLevel As LevelLineGraphy = Nothing
                        lineLevel.lineGraphy = overObjGraphy
                        lineLevel.upheight = boardHeight
                        lineLevel.downheight = boardDownheight
                        lineLevel.elem = cBoard
                        retCol.Add(lineLevel)
                        poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)
                    Next
                End If
            Next
        End If

        ' Side girders are the girders listed alongside the current element; each one is rebuilt
        ' against the others before it is intersected.
        If Not colSideGirder Is Nothing AndAlso colSideGirder.Count > 0 Then
            '相交，且另一侧并列梁尚未创建，则创建
            For Each pGirder As Element In colSideGirder
                ' The current element can appear in its own side list and is skipped.
                If pGirder.Id = elem.Id Then Continue For
                Dim girderUpheight1 As Integer = 0
                Dim girderDownheight1 As Integer = 0
                Dim lineGraphy1 As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pGirder)
                ' Both class names are read through elements fetched again by their integer ids,
                ' so the comparison on the next lines uses the same lookup for both sides.
                Dim girderClassName1 As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(pGirder.Id.IntegerValue)), m_doc, DBLIBCommon.KCQF)
                '判断这根梁是否已创建，即标识小的先创建
                If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(elem.Id.IntegerValue)), m_doc, DBLIBCommon.KCQF) = girderClassName1 Then
                    ' Among side girders with the same class name as the current element, one with
                    ' a lower id is skipped, so each pair is handled from one side only. Example:
                    ' with elem id 120, a side girder 100 of the same class is skipped, while 150
                    ' is processed.
                    If pGirder.Id <> elem.Id AndAlso pGirder.Id.IntegerValue < elem.Id.IntegerValue Then Continue For
                End If

                ' sideGirderCol holds every side girder except pGirder.
                Dim sideGirderCol As New Collection
                For Each curElem As Element In colSideGirder
                    If curElem.Id.IntegerValue = pGirder.Id.IntegerValue Then Continue For
                    sideGirderCol.Add(curElem)
                Next
                sideGirderCol.Add(curEle)

                ' The rebuilt graphy replaces lineGraphy1 and feeds both the GetGirderXS test and
                ' the area below; a Nothing result skips the girder.
                lineGraphy1 = GirderBase.ConstructQFGGirderLocationGraphy(pGirder, lineGraphy1, sideGirderCol, Nothing)
                If lineGraphy1 Is Nothing Then Continue For

                ' The same height rule as for crossing girders, applied to the rebuilt graphy.
                If Math.Abs(GriderClass.GetGirderXS(lineGraphy1, pGirder) - 1) < 0.0001 Then
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, pGirder, girderDownheight1, girderUpheight1)
                Else
                    Dim loca As BoundingBoxXYZ = pGirder.BoundingBox(m_doc.GetElement(pGirder.OwnerViewId))

                    Dim maxHeight As Double = loca.Max.Z * 304.8
                    Dim minHeight As Double = loca.Min.Z * 304.8

                    Dim midHeight As Double = (maxHeight + minHeight) / 2

                    '梁高度

                    Dim pGirderXs As Integer = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, pGirderXs, Nothing, m_app)

                    ' The depth is split around the box centre, and the band is then moved so its
                    ' top meets downHeight.
                    girderUpheight1 = midHeight + pGirderXs / 2
                    girderDownheight1 = midHeight - pGirderXs / 2
                    Dim moveHeight As Double = downHeight - girderUpheight1
                    girderUpheight1 += moveHeight
                    girderDownheight1 += moveHeight
                End If

                ' Only side girders whose shifted band crosses the current band go on to the area
                ' step.
                If IsCross(downHeight, upHeight, girderUpheight1, girderDownheight1) Then
                    Dim sideEleDownHeight1 As Double = 0
                    Dim sideEleUpHeight1 As Double = 0
                    ' A second GetGriderHeight call, with Nothing in place of m_app, supplies
                    ' sideEleUpHeight1; half of it is passed to GetAreaObj with the rebuilt
                    ' graphy.
                    MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, sideEleDownHeight1, sideEleUpHeight1, Nothing)
                    '--------------------------取梁范围线-----------
                    Dim girderLineGraphy1 As CadLib.GraphicsBlock = GetAreaObj(lineGraphy1, sideEleUpHeight1 / 2)
                    If girderLineGraphy1 Is Nothing Then Continue For
                    '求梁的区域框与板进行交集
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    ' The side girder area is cut against the current element's outline, just as
                    ' for crossing girders.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderLineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    ' Tests the side girder area against CurGraphy before the pieces are recorded.
                    If OverlayClass.IsOverGraphy1(CurGraphy, girderLineGraphy1) Then
                        '搭接上
                        For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                            Dim lineLevel As LevelLineGraphy = Nothing
                            lineLevel.lineGraphy = overObjGraphy
                            lineLevel.upheight = girderUpheight1
                            lineLevel.downheight = girderDownheight1
                            lineLevel.elem = pGirder
                            retCol.Add(lineLevel)
                            poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)
                        Next
                    Else
                        For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                            Dim lineLevel As LevelLineGraphy = Nothing
                            lineLevel.lineGraphy = overObjGraphy
                            lineLevel.upheight = girderUpheight1
                            lineLevel.downheight = girderDownheight1
                            lineLevel.elem = pGirder
                            retCol.Add(lineLevel)
                            poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)
                        Next
                    End If
                End If
            Next
        End If

        '是否延伸到端部的构件,筛选
        Dim colEndToGirder As New Collection
        ' An end girder counts as an extension target only when its list holds exactly one element
        ' (Collection index 1 is its first item), its line is not parallel to CurGraphy, and its
        ' first GetGriderHeight output exceeds girderUpHeight. Example: girderUpHeight 500 with an
        ' end value of 600 qualifies; 500 does not.
        If Not colEndGirder0 Is Nothing AndAlso colEndGirder0.Count > 0 AndAlso colEndGirder0.Count = 1 Then
            '取得延伸目标
            Dim pGirder As Element = colEndGirder0(1)

            If Not LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pGirder), CurGraphy) Then
                Dim endGirderDownheight As Integer = 0
                Dim endGirderUpheight As Integer = 0

                Call MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, endGirderDownheight, endGirderUpheight, m_app)

                If endGirderDownheight > girderUpHeight Then
                    colEndToGirder.Add(pGirder)
                End If
            End If
        End If

        ' The other end is tested the same way; both ends can qualify, giving up to two targets.
        If Not colEndGirder1 Is Nothing AndAlso colEndGirder1.Count > 0 AndAlso colEndGirder1.Count = 1 Then
            '取得延伸目标
            Dim pGirder As Element = colEndGirder1(1)
            If Not LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pGirder), CurGraphy) Then
                Dim endGirderDownheight As Integer = 0
                Dim endGirderUpheight As Integer = 0

                Call MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, endGirderDownheight, endGirderUpheight, m_app)

                If endGirderDownheight > girderUpHeight Then
                    colEndToGirder.Add(pGirder)
                End If
            End If
        End If
        ' Qualifying end girders then go through the same GetGirderXS test, height shift, IsCross
        ' test and area intersection as crossing girders.
        If colEndToGirder.Count > 0 Then
            For Each pGirder As Element In colEndToGirder
                ' An end target that is the current element itself adds nothing.
                If pGirder.Id = elem.Id Then Continue For
                Dim girderUpheight1 As Integer = 0
                Dim girderDownheight1 As Integer = 0
                Dim lineGraphy1 As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, pGirder)
                If lineGraphy1 Is Nothing Then Continue For
                ' When GetGirderXS gives 1, the absolute heights are used; otherwise the band
                ' comes from the bounding box.
                If Math.Abs(GriderClass.GetGirderXS(lineGraphy1, pGirder) - 1) < 0.0001 Then
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, pGirder, girderDownheight1, girderUpheight1)
                Else
                    Dim loca As BoundingBoxXYZ = pGirder.BoundingBox(m_doc.GetElement(pGirder.OwnerViewId))

                    Dim maxHeight As Double = loca.Max.Z * 304.8
                    Dim minHeight As Double = loca.Min.Z * 304.8

                    Dim midHeight As Double = (maxHeight + minHeight) / 2

                    '梁高度

                    Dim pGirderXs As Integer = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, pGirder, pGirderXs, Nothing, m_app)

                    girderUpheight1 = midHeight + pGirderXs / 2
                    girderDownheight1 = midHeight - pGirderXs / 2
                    ' The band is moved so that its top matches downHeight while its depth stays
                    ' the same.
                    Dim moveHeight As Double = downHeight - girderUpheight1
                    girderUpheight1 += moveHeight
                    girderDownheight1 += moveHeight
                End If

                If IsCross(downHeight, upHeight, girderUpheight1, girderDownheight1) Then
                    '--------------------------取梁范围线-----------
                    Dim girderLineGraphy1 As CadLib.GraphicsBlock = ConstructGirderAreaObj(pGirder)
                    If girderLineGraphy1 Is Nothing Then Continue For
                    '求梁的区域框与板进行交集
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    ' Pieces of the current outline covered by the end girder area become records
                    ' and shared entries, as above.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderLineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                        Dim lineLevel As LevelLineGraphy = Nothing
                        lineLevel.lineGraphy = overObjGraphy
                        lineLevel.upheight = girderUpheight1
                        lineLevel.downheight = girderDownheight1
                        lineLevel.elem = pGirder
                        retCol.Add(lineLevel)
                        poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)
                    Next
                End If
            Next
        End If

        '相交小于当前板的墙体
        If Not colCrossQWall Is Nothing AndAlso colCrossQWall.Count > 0 Then
            ' Walls are matched by the absolute heights from GetWallAbsoluteUDHeight and cut with
            ' the wall's own graphy.
            For Each pWall As Element In colCrossQWall
                Dim wallAbsDownHeight As Double = 0
                Dim wallAbsUpHeight As Double = 0

                Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, pWall, wallAbsDownHeight, wallAbsUpHeight)

                If IsCross(Me.upHeight, Me.downHeight, wallAbsDownHeight, wallAbsUpHeight) Then
                    ' A wall without a graphy is skipped.
                    Dim lineGraphy1 As CadLib.GraphicsBlock = GetWallGraphy(pWall)
                    If lineGraphy1 Is Nothing Then Continue For
                    '求交+取砼体位置
                    Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                    ' Intersects the current outline with the wall graphy before the path test
                    ' below.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, lineGraphy1, overObjGraphyCols)
                    If overObjGraphyCols Is Nothing Then Continue For
                    ' When the wall overlaps the current element's area, pieces lying on the
                    ' wall's own path (IsOnObjPath) are dropped; otherwise every piece is kept.
                    ' Wall records go only into retCol, never into poleWallGirderAreaParam.
                    If OverlayClass.IsOverGraphy1(areaLineGraphy, lineGraphy1) Then

                        For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                            If OverlayClass.IsOnObjPath(lineGraphy1, overObjGraphy) Then Continue For
                            Dim lineLevel As LevelLineGraphy = Nothing
                            lineLevel.lineGraphy = overObjGraphy
                            lineLevel.upheight = wallAbsDownHeight
                            lineLevel.downheight = wallAbsUpHeight
                            lineLevel.elem = pWall
                            retCol.Add(lineLevel)
                        Next
                    Else
                        ' Without an overlap of the element's area, every intersection piece is
                        ' recorded.
                        For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                            '不相等
                            Dim lineLevel As LevelLineGraphy = Nothing
                            lineLevel.lineGraphy = overObjGraphy
                            lineLevel.upheight = wallAbsDownHeight
                            lineLevel.downheight = wallAbsUpHeight
                            lineLevel.elem = pWall
                            retCol.Add(lineLevel)
                        Next
                    End If
                End If
            Next
        End If
        '相交小于当前板的相交墙柱
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 Then
            ' Each door, window or opening is tied to its host wall; an element that is neither a
            ' FamilyInstance nor an Opening, or that has no host, is skipped.
            For Each pDoorWindow As Element In colCrossMCD
                Dim pWall As Element = Nothing
                Dim wallXs As Integer = 0
                If TypeOf (pDoorWindow) Is FamilyInstance Then
                    pWall = TryCast(pDoorWindow, FamilyInstance).Host
                ElseIf TypeOf (pDoorWindow) Is Opening Then
                    pWall = TryCast(pDoorWindow, Opening).Host
                End If
                If pWall Is Nothing Then Continue For
                ' The host wall's ply sets the width: half of wallXs is passed to GetAreaObj
                ' around each location graphy.
                wallXs = MemoryProperDataClass.GetWallPlyByType(m_doc, pWall)

                Dim mcdDownHeight As Double = 0
                Dim mcdUpHeight As Double = 0

                ' Heights of the door, window or opening itself, not of its host wall, are tested
                ' against the current band.
                Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, pDoorWindow, mcdDownHeight, mcdUpHeight)

                If IsCross(Me.upHeight, Me.downHeight, mcdDownHeight, mcdUpHeight) Then
                    '相交
                    If MemoryProperDataClass.GetComponentClassName(pDoorWindow, m_doc, DBLIBCommon.KCQF) = DBLIBCommon.JLZ Then
                        '构造钢筋柱
                        Dim colMlc As Collection = ConstructMLCLocation(m_doc, pDoorWindow)
                        ' For JLZ members, ConstructMLCLocation returns several LevelLineGraphy
                        ' records, each with its own heights, and those heights are copied into
                        ' the result in place of the member's own heights.
                        For Each tPt1 As LevelLineGraphy In colMlc
                            ' Each location line is widened by half the wall ply before the cut; a
                            ' location that cannot be widened is skipped.
                            Dim areaBoradLineGraphy1 As CadLib.GraphicsBlock = GetAreaObj(tPt1.lineGraphy, wallXs / 2)
                            If areaBoradLineGraphy1 Is Nothing Then Continue For
                            '取得梁板线求交
                            Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaBoradLineGraphy1, overObjGraphyCols)
                            If overObjGraphyCols Is Nothing Then Continue For
                            For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                                Dim lineLevel As LevelLineGraphy = Nothing
                                lineLevel.lineGraphy = overObjGraphy
                                lineLevel.upheight = tPt1.upheight
                                lineLevel.downheight = tPt1.downheight
                                lineLevel.elem = pDoorWindow
                                retCol.Add(lineLevel)
                                poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)

                            Next
                        Next
                    Else
                        Dim lineGraphy1 As CadLib.GraphicsBlock = Nothing
                        ' Openings use ConstructHoleLocation and other members use
                        ' ConstructDoorWindowLocation, so both kinds share the widening and
                        ' intersection steps below.
                        If TypeOf pDoorWindow Is Opening Then
                            lineGraphy1 = ConstructHoleLocation(m_doc, pDoorWindow)
                        Else
                            lineGraphy1 = ConstructDoorWindowLocation(m_doc, pDoorWindow)
                        End If
                        If lineGraphy1 Is Nothing Then Continue For

                        ' The location is widened by half the host wall's ply before it is cut
                        ' against lineGraphy.
                        Dim areaBoradLineGraphy1 As CadLib.GraphicsBlock = GetAreaObj(lineGraphy1, wallXs / 2)
                        If areaBoradLineGraphy1 Is Nothing Then Continue For
                        '取得梁板线求交
                        Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaBoradLineGraphy1, overObjGraphyCols)
                        If overObjGraphyCols Is Nothing Then Continue For
                        For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                            Dim lineLevel As LevelLineGraphy = Nothing
                            lineLevel.lineGraphy = overObjGraphy
                            lineLevel.upheight = mcdDownHeight
                            lineLevel.downheight = mcdUpHeight
                            lineLevel.elem = pDoorWindow
                            retCol.Add(lineLevel)
                            poleWallGirderAreaParam.Add(lineLevel.LineToOverObjClass)

                        Next
                    End If
                End If
            Next
        End If

        ' Final pass over the shared collection, covering entries from earlier calls and those
        ' added above; each usable entry is intersected with lineGraphy again.
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each p As OverObjClass In poleWallGirderAreaParam
                ' Entries whose id is DBNull or 0, or that have no area object, cannot be resolved
                ' and are skipped.
                If IsDBNull(p.id) Then Continue For
                If p.id = 0 Then Continue For
                If p.obj Is Nothing Then Continue For
                Dim overObjGraphyCols() As CadLib.GraphicsBlock = Nothing
                ' Each remaining entry's area is cut against the current outline, and the stored
                ' heights carry over to every resulting piece.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, p.obj, overObjGraphyCols)
                If overObjGraphyCols Is Nothing Then Continue For
                For Each overObjGraphy As CadLib.GraphicsBlock In overObjGraphyCols
                    Dim lineLevel As LevelLineGraphy = Nothing
                    lineLevel.lineGraphy = overObjGraphy
                    lineLevel.upheight = p.upHeight
                    lineLevel.downheight = p.downHeight
                    ' The element is fetched again from the stored id, so entries from earlier
                    ' calls still point at document elements.
                    lineLevel.elem = m_doc.GetElement(New ElementId(p.id))
                    retCol.Add(lineLevel)
                Next
            Next
        End If
        ' Records come back in processing order: crossing girders, CT members, boards, side
        ' girders, end girders, walls, door and window members, then the final pass.
        Return retCol
    End Function


End Class
