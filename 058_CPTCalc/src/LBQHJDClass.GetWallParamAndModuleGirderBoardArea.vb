' Measures how a wall's side areas are covered by the girders, floor boards, columns and other
' walls that cross it, and sums those areas per component class. GetWallParam builds a
' TWallAreaParam with the wall's name, height and side lengths, then sends each present side line
' through GetWallModuleGirderBoardAreaByEntity. That method asks GetLevelLineGraphy for the
' crossing pieces and board holes, groups them by elevation and removes repeats. It then adds
' length times overlap height into running totals and subtracts board holes afterwards.
' GetLevelAreaGraphy builds a similar list against an area outline, and GetWallLenParam turns
' accumulated values into ratios of the wall's centre band area.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports ComponentProper
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib
Imports System.Windows
Imports System.Windows.Controls
Imports System.Math
Imports CommonLib
Imports Graphics2DLib
Imports Winforms = System.Windows.Forms

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns OverObjClass entries for girders and boards whose heights overlap the wall and whose
    ''' outlines overlap areaGraphy, plus copies of the pole and wall entries passed in. Board holes
    ''' that overlap go to colFloorHoleLevelGraphy instead.
    ''' </summary>
    Private Function GetLevelAreaGraphy(ByVal wall As Autodesk.Revit.DB.Element, ByVal xs As Double, ByVal areaGraphy As CadLib.GraphicsBlock, poleWallGirderAreaParam As Collection, colCrossGirder As Collection, colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        'include defaultObj
        Dim colRetObjParam As New Collection
        ' With no crossing floors or girders, an empty collection comes back and
        ' colFloorHoleLevelGraphy is left as the caller passed it, even if poleWallGirderAreaParam
        ' has entries.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            Return colRetObjParam
        End If
        colFloorHoleLevelGraphy = New Collection
        Dim wallUpRelHeight As Double = 0
        Dim wallDownRelHeight As Double = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpRelHeight, wallDownRelHeight)
        Dim wallSide1Obj As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallThickness As Double = GetWallPlyByType(m_doc, wall)
        ' Falls back to the instance width when the type gives no thickness; Revit stores lengths
        ' in feet, so multiplying by 304.8 gives millimetres.
        If wallThickness = 0 Then
            Dim wallPly As Double = CType(wall, Autodesk.Revit.DB.Wall).Width * 304.8
            wallThickness = wallPly
        End If
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girderEle As Autodesk.Revit.DB.Element In colCrossGirder
                Dim girderUpRelHeight As Integer = 0
                Dim girderDownRelHeight As Integer = 0
                Dim girderObj As GraphicsBlock = GriderClass.GetGirderLine(girderEle)
                If girderObj IsNot Nothing Then
                    ' A girder whose factor is 1 within tolerance takes its absolute heights
                    ' directly. This call takes the down height before the up height, the reverse
                    ' of the wall call.
                    If Math.Abs(GriderClass.GetGirderXS(girderObj, girderEle) - 1) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, girderEle, girderDownRelHeight, girderUpRelHeight)
                    Else
                        ' Otherwise the band is built from the bounding box centre and the girder
                        ' height. The box is taken in the element's owner view.
                        Dim GirderElevBox As Autodesk.Revit.DB.BoundingBoxXYZ = girderEle.get_BoundingBox(m_doc.GetElement(girderEle.OwnerViewId))
                        Dim girderMaxElev As Double = GirderElevBox.Max.Z * 304.8
                        Dim girderMinElev As Double = GirderElevBox.Min.Z * 304.8
                        Dim girderElevCenter As Double = (girderMaxElev + girderMinElev) / 2
                        Dim girderHeight As Integer = 0
                        GetGriderHeight(m_doc, girderEle, girderHeight, 0, m_app)
                        girderUpRelHeight = CInt(girderElevCenter + girderHeight / 2)
                        girderDownRelHeight = CInt(girderElevCenter - girderHeight / 2)
                        ' Shifts the whole band so its top meets the wall top while keeping its
                        ' height. Example: wall top 3000, box centre 2900, height 600 gives
                        ' 3200/2600; the shift of -200 makes it 3000/2400.
                        Dim falg As Double = wallUpRelHeight - girderUpRelHeight
                        girderUpRelHeight = CInt(girderUpRelHeight + falg)
                        girderDownRelHeight = CInt(girderDownRelHeight + falg)
                    End If
                    If IsCross(CInt(wallUpRelHeight), CInt(wallDownRelHeight), CInt(girderUpRelHeight), CInt(girderDownRelHeight), 0) Then
                        ' A polyline girder running parallel to the wall midline is skipped when
                        ' IsAnGirder accepts it for the wall thickness and girder width.
                        If TypeOf (girderObj) Is PolyLineBlock AndAlso GraphicsMathLib.LayerObjectClass.IsParallelObj(wallSide1Obj, girderObj) Then
                            Dim girderWid As Double = 0
                            ' Passing 0 for the height slot and Nothing for the application makes
                            ' this call fill only the width.
                            GetGriderHeight(m_doc, girderEle, 0, girderWid, Nothing)
                            If IsAnGirder(wallSide1Obj, wallThickness, girderObj, girderWid) Then
                                Continue For
                            End If
                        End If
                        Dim girderboUpHeight As Integer = 0
                        Dim girderboDownHeight As Integer = 0

                        '确定梁的下标高
                        GetGriderHeight(m_doc, girderEle, girderboDownHeight, girderboUpHeight, m_app)

                        ' The girder counts only if its constructed outline overlaps the area
                        ' graphic; priority 2 tags it as a girder entry.
                        Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girderEle)
                        If girderAreaObj IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, girderAreaObj) Then
                            Dim overObjParam As New OverObjClass
                            overObjParam.obj = girderAreaObj
                            overObjParam.upHeight = CInt(girderUpRelHeight)
                            overObjParam.downHeight = CInt(girderDownRelHeight)
                            overObjParam.id = girderEle.Id.IntegerValue
                            overObjParam.priority = 2
                            colRetObjParam.Add(overObjParam)
                        End If
                    End If
                End If
            Next
        End If
        ' One GriderClass instance serves the hole lookups for every board.
        Dim grbj = New GriderClass
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each BoardEle As Autodesk.Revit.DB.Element In colCrossFloor

                Dim boardXs = 1.0
                If TypeOf (BoardEle) IsNot FamilyInstance Then
                    boardXs = BoardClass.GetBoardXS(BoardEle.Document, m_app, BoardEle, False)
                End If
                ' When the caller's factor is not 1, boards whose own factor is 1 are skipped.
                ' FamilyInstance boards keep a factor of 1 without being queried.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(boardXs - 1) < 0.0001 Then Continue For
                Dim boardUpRelHeight As Integer = 0
                Dim boardDownRelHeight As Integer = 0
                If Math.Abs(boardXs - 1) < 0.0001 Then
                    GetBoardAbsoluteUDHeight(m_doc, BoardEle, boardUpRelHeight, boardDownRelHeight)
                Else
                    Dim boardPly As Double = GetBoardPlyByType(m_doc, BoardEle)
                    Dim boardBoundBox As Autodesk.Revit.DB.BoundingBoxXYZ = BoardEle.get_BoundingBox(m_doc.GetElement(BoardEle.OwnerViewId))
                    Dim boardMaxElev As Double = boardBoundBox.Max.Z * 304.8
                    Dim boardMinElev As Double = boardBoundBox.Min.Z * 304.8
                    ' With no type thickness, the raw box top and bottom are used. Otherwise the
                    ' band is centred on the box middle with the type thickness. Example: max
                    ' 3000, min 2800, thickness 120 gives (5800+120)/2 = 2960 and (5800-120)/2 =
                    ' 2840.
                    If boardPly = 0.0 Then
                        boardUpRelHeight = CInt(boardMaxElev)
                        boardDownRelHeight = CInt(boardMinElev)
                    Else
                        boardUpRelHeight = CInt((boardMaxElev + boardMinElev + boardPly) / 2)
                        boardDownRelHeight = CInt((boardMaxElev + boardMinElev - boardPly) / 2)
                    End If

                End If
                If IsCross(CInt(wallUpRelHeight), CInt(wallDownRelHeight), CInt(boardUpRelHeight), CInt(boardDownRelHeight), 0) Then
                    Dim boardBottomObj As GraphicsBlock = GetBoardBottomAreaObj(BoardEle)
                    ' Boards are tested on their bottom outline and tagged priority 4.
                    If boardBottomObj IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, boardBottomObj) Then
                        Dim overObjParam As New OverObjClass
                        overObjParam.obj = boardBottomObj
                        overObjParam.upHeight = CInt(boardUpRelHeight)
                        overObjParam.downHeight = CInt(boardDownRelHeight)
                        overObjParam.id = BoardEle.Id.IntegerValue
                        overObjParam.priority = 4
                        colRetObjParam.Add(overObjParam)

                        ' Holes are read only for boards that passed both the height and outline
                        ' tests. Each overlapping hole keeps its board's band and id, so it can
                        ' later be matched to that board and subtracted.
                        Dim colBoardHole As Collection = grbj.GetHoleObj(m_doc, m_app, BoardEle)
                        If Not colBoardHole Is Nothing AndAlso colBoardHole.Count > 0 Then
                            For Each bd As GraphicsBlock In colBoardHole
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bd) Then
                                    Dim lHoleParam As New OverObjClass
                                    lHoleParam.obj = bd
                                    lHoleParam.upHeight = boardUpRelHeight
                                    lHoleParam.downHeight = boardDownRelHeight
                                    lHoleParam.id = BoardEle.Id.IntegerValue
                                    overObjParam.priority = 4
                                    colFloorHoleLevelGraphy.Add(lHoleParam)
                                End If
                            Next
                        End If

                    End If
                End If
            Next
        End If
        ' Pole and wall entries are copied without any height or overlap test and tagged priority
        ' 1. The copies share the original obj references.
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each polewalllParam As OverObjClass In poleWallGirderAreaParam
                Dim overObjParam As New OverObjClass
                overObjParam.obj = polewalllParam.obj
                overObjParam.upHeight = polewalllParam.upHeight
                overObjParam.downHeight = polewalllParam.downHeight
                overObjParam.id = polewalllParam.id
                overObjParam.priority = 1
                colRetObjParam.Add(overObjParam)
            Next
        End If
        Return colRetObjParam
    End Function

    ''' <summary>
    ''' Resets wParam, then fills name, height (top minus bottom) and side lengths. Both side lines
    ''' feed the same twallArea, poleArea, girderArea and boardArea fields, so the totals are the
    ''' sum over the two sides.
    ''' </summary>
    Private Sub GetWallParam(ByVal colCrossKQPole As Collection, colCrossGirder As Collection, colCrossFloor As Collection, ByVal colCrossWall As Collection, ByVal WallObj As GraphicsBlock, ByVal WallObj1 As GraphicsBlock, ByVal WallObj2 As GraphicsBlock, ByVal wall As Autodesk.Revit.DB.Element, ByRef wParam As TWallAreaParam, ByRef col3DCheckId As Collection)
        wParam = New TWallAreaParam
        wParam.name = wall.Name
        Dim wallUpRelHeight As Integer = 0
        Dim wallDownRelHeight As Integer = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpRelHeight, wallDownRelHeight)
        wParam.height = wallUpRelHeight - wallDownRelHeight
        Dim wallPly As Double = GetWallPlyByType(m_doc, wall)
        Dim wallCenterObj As GraphicsBlock = GetAreaObj(WallObj, wallPly / 2)
        ' A Nothing side line is skipped, leaving its length at the new object's default.
        If WallObj1 Is Nothing = False Then
            wParam.len1 = WallObj1.CalcLen()
            ' Both sides are measured with factor 1, so boards whose own factor is 1 are not
            ' filtered out in the level lookup.
            GetWallModuleGirderBoardAreaByEntity(wall, WallObj1, 1, colCrossWall, colCrossKQPole, colCrossGirder, colCrossFloor, wParam.twallArea, wParam.poleArea, wParam.girderArea, wParam.boardArea, col3DCheckId)
        End If
        If WallObj2 Is Nothing = False Then
            wParam.len2 = WallObj2.CalcLen()
            GetWallModuleGirderBoardAreaByEntity(wall, WallObj2, 1, colCrossWall, colCrossKQPole, colCrossGirder, colCrossFloor, wParam.twallArea, wParam.poleArea, wParam.girderArea, wParam.boardArea, col3DCheckId)
        End If
    End Sub
    ''' <summary>
    ''' Produces ratios rather than areas for the wall's band. Each accumulated value from
    ''' GetAverGirderBoardPly is divided by the area of the band around WallObj at half the type
    ''' thickness.
    ''' </summary>
    Private Sub GetWallLenParam(ByVal colCrossGirder As Collection, colCrossFloor As Collection, colCrossPole As Collection, ByVal colCrossTWall As Collection, ByVal WallObj As GraphicsBlock, ByVal wall As Autodesk.Revit.DB.Element, ByRef wParam As TWallLenParam, ByRef col3DCheckId As Collection)
        wParam = New TWallLenParam
        wParam.name = wall.Name
        Dim wallUpRelHeight As Integer = 0
        Dim wallDownRelHeight As Integer = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpRelHeight, wallDownRelHeight)
        wParam.height = wallUpRelHeight - wallDownRelHeight
        Dim wallPly As Double = GetWallPlyByType(m_doc, wall)
        Dim wallCenterObj As GraphicsBlock = GetAreaObj(WallObj, wallPly / 2)
        Dim girderArea As Double = 0
        Dim girdeLen As Double = 0
        Dim girderArea1 As Double = 0
        Dim girdeLen1 As Double = 0

        ' The second, fourth, fifth and sixth results are filled by this call. They map, in that
        ' order, to twallLen, girderLen, boardLen and poleLen below.
        GetAverGirderBoardPly(wall, wallCenterObj, False, girderArea, girderArea1, girdeLen, girdeLen1, colCrossGirder, colCrossFloor, colCrossPole, colCrossTWall, col3DCheckId)

        ' The band area is the divisor for all four ratios, so it must be nonzero for the results
        ' to be finite.
        wParam.twallLen = girderArea / wallCenterObj.CalcArea
        wParam.girderLen = girderArea1 / wallCenterObj.CalcArea
        wParam.boardLen = girdeLen / wallCenterObj.CalcArea
        wParam.poleLen = girdeLen1 / wallCenterObj.CalcArea

    End Sub
    '根据实体获取墙相应图形区间的梁图形
    '把梁和板的面积分别放到girderArea和boardArea中，两种参数值都是累加的
    Private Sub GetWallModuleGirderBoardAreaByEntity(ByVal wall As Autodesk.Revit.DB.Element, ByVal wallSideLineObj As GraphicsBlock, _
                        xs As Double, ByVal colCrossTWall As Collection, ByVal colCrossPole As Collection, colCrossGirder As Collection, ByVal colCrossFloor As Collection, _
                        ByRef wallArea As Double, ByRef poleArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, ByRef col3DCheckId As Collection)
        ' When all four crossing collections are empty, it returns at once and the ByRef totals
        ' keep their incoming values.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) Then
            Return
        End If
        '计算墙的绝对标高
        Dim wallUpRelHeight As Double = 0
        Dim wallDownRelHeight As Double = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpRelHeight, wallDownRelHeight)
        '计算梁在墙上的分层面
        Dim colFloorHoleLevelGraphy As Collection = Nothing
        ' GetLevelLineGraphy fills colFloorHoleLevelGraphy as well as returning the crossing
        ' pieces. Both are then grouped by elevation.
        Dim grColl As Collection = GetLevelLineGraphy(wall, xs, wallSideLineObj, colCrossTWall, colCrossPole, colCrossGirder, colCrossFloor, colFloorHoleLevelGraphy)
        Dim orderGrColl As Collection = OrderAreaGraphysByElevation1(grColl)
        If orderGrColl Is Nothing = False Then

            ' Each group is de-duplicated along the side line before measuring, so overlapping
            ' pieces in one group are not counted twice.
            For Each lColl As Collection In orderGrColl
                If lColl.Count = 0 Then Continue For
                Dim lOrderObjParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(wallSideLineObj, lColl, lOrderObjParam)
                If lOrderObjParam IsNot Nothing AndAlso lOrderObjParam.Count > 0 Then
                    For Each olParam As OverObjClass In lOrderObjParam
                        ' Entries with id 0 have no model element to classify and are skipped.
                        If olParam.id = 0 Then Continue For
                        Dim pelg As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(olParam.id))
                        Dim colCptName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(pelg, m_doc, "结构构件配置标记")
                        Dim lGirderHeight As Integer = 0
                        ' The added area uses the value IsCross leaves in lGirderHeight; if it
                        ' stays 0, nothing is added.
                        If IsCross(CInt(wallUpRelHeight), CInt(wallDownRelHeight), olParam.upHeight, olParam.downHeight, lGirderHeight) Then
                            ' The class mark chooses the total. Example: a KZ piece 600 long with
                            ' an overlap height of 400 adds 240000 to poleArea; any class not
                            ' listed adds nothing.
                            If colCptName = "KZ" OrElse colCptName = "KZS" OrElse colCptName = "KZX" OrElse colCptName = "BX" Then
                                poleArea += olParam.obj.CalcLen * lGirderHeight
                            ElseIf colCptName = "QL" OrElse colCptName = "QLA" Then
                                wallArea += olParam.obj.CalcLen * lGirderHeight
                            ElseIf colCptName = "LB" Then
                                ' A board band taller than 1000 is not taken as its thickness. The
                                ' board type's thickness is used instead.
                                If Math.Abs(olParam.upHeight - olParam.downHeight) > 1000 Then
                                    lGirderHeight = GetBoardPlyByType(m_doc, m_doc.GetElement(New Autodesk.Revit.DB.ElementId(olParam.id)))
                                End If
                                boardArea += olParam.obj.CalcLen * lGirderHeight
                                ' The check collection is keyed by the id string; testing the key
                                ' first avoids the exception that Add raises for a duplicate key.
                                If col3DCheckId.Contains(olParam.id.ToString()) = False Then
                                    col3DCheckId.Add(olParam.id, olParam.id.ToString())
                                End If
                            ElseIf colCptName = "DORLETOR" OrElse colCptName = "GDL" OrElse colCptName = "KL" OrElse colCptName = "L" Then
                                girderArea += olParam.obj.CalcLen * lGirderHeight
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' Second pass over board holes with the same grouping, overlap and thickness rules. Each
        ' matching LB hole's length times height is subtracted from boardArea, so the board total
        ' is net of openings.
        Dim orderGrColl2 As Collection = OrderAreaGraphysByElevation1(colFloorHoleLevelGraphy)
        If orderGrColl2 Is Nothing = False Then
            For Each lColl As Collection In orderGrColl2
                If lColl.Count = 0 Then Continue For
                Dim lOrderObjParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(wallSideLineObj, lColl, lOrderObjParam)
                If lOrderObjParam IsNot Nothing AndAlso lOrderObjParam.Count > 0 Then
                    For Each olParam As OverObjClass In lOrderObjParam
                        If olParam.id = 0 Then Continue For
                        Dim pelg As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(olParam.id))
                        Dim colCptName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(pelg, m_doc, "结构构件配置标记")
                        Dim lGirderHeight As Integer = 0
                        If IsCross(CInt(wallUpRelHeight), CInt(wallDownRelHeight), olParam.upHeight, olParam.downHeight, lGirderHeight) Then
                            If colCptName = "LB" Then
                                If Math.Abs(olParam.upHeight - olParam.downHeight) > 1000 Then
                                    lGirderHeight = GetBoardPlyByType(m_doc, m_doc.GetElement(New Autodesk.Revit.DB.ElementId(olParam.id)))
                                End If
                                boardArea -= olParam.obj.CalcLen * lGirderHeight
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Class
