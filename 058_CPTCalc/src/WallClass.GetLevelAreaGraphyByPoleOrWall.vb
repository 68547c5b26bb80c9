' Collects, for one wall and one point on it, the plan outlines of beams, floors, columns,
' crossing walls and openings that may cut the wall's face at that point, each wrapped as a
' LevelAreaGraphy with its element and top and bottom heights. The wall's absolute top and bottom
' heights are read once and every candidate must pass IsCross against them before its outline is
' built. Beams, columns and crossing walls get their heights by dropping a vertical probe line at
' the point through their top and bottom faces. Floors and openings use their own height helpers,
' and acceptance is then decided by visibility from the point or by overlap with the caller's area
' outline.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports System.Math
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports ComponentLib
Imports ComponentLib.GeometryClass
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.ComponentMath
Imports ElevationLib.CustomXML
Imports ElevationLib.ProjectPara
Imports ElevationLib.MemoryProperDataClass
Imports ComponentProper

''' <summary>
''' 墙面分割
''' </summary>
Partial Class WallClass
    Inherits BaoWenDecorateBase

#Region ""
    ''' <summary>
    ''' 获取层内面积图元
    ''' </summary>
    ''' <param name="wall">当前作用墙</param>
    ''' <param name="pt">交点</param>
    ''' <param name="isContainVerticalGirder">层内面积是否包含垂直于墙面的梁</param>
    Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal poleOrwall As Element, _
                                        ByVal pt As PointDouble, _
                                         ByVal isContainVerticalGirder As Boolean, _
                                      ByVal xs As Double, ByVal areaGraphy As CadLib.GraphicsBlock, _
                                        ByVal colCrossGirder As Collection, _
                                        ByVal colCrossFloor As Collection, _
                                        ByVal colCrossQWall As Collection, _
                                        ByVal colCrossMCD As Collection, _
                                        ByVal colCrossTWall As Collection) As Collection

        ' Returned as is on each early exit, so callers always get a Collection, possibly empty,
        ' and never Nothing.
        Dim result As New Collection

        ' The early exit needs floors, beams, columns, crossing walls and openings all to be
        ' empty.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0 Then
                    If (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) AndAlso _
                        (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
                        Return result
                    End If
                End If
            End If
        End If

        Dim wallUHeight As Double
        Dim wallDHeight As Double

        ' Fills wallUHeight and wallDHeight by reference; every IsCross test below compares
        ' against these two values after converting them with CInt.
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUHeight, wallDHeight)

        ' Both the midline and the wall outline are built before the null check at the return
        ' below.
        Dim midline As CadLib.GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallArea As CadLib.GraphicsBlock = GetWallGraphy(wall)

        Dim wallPly As Double

        wallPly = GetWallPlyByType(m_doc, wall)

        ' A type thickness of zero falls back to Revit's Wall.Width; the CType there requires the
        ' element to be a Wall.
        If wallPly = 0 Then
            wallPly = CType(wall, Wall).Width
        End If

        ' Without a midline or an outline no candidate can be tested for parallelism, so the
        ' method returns the empty result even when the collections hold elements.
        If midline Is Nothing OrElse wallArea Is Nothing Then
            Return result
        End If

        ' One GriderClass instance serves both beam-line extension here and the floor hole lookup
        ' further down.
        Dim girder As New GriderClass

        '查找交叉梁
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girderComp As Element In colCrossGirder
                Dim downheight As Integer = 0
                Dim upheight As Integer = 0

                Dim girderLine As CadLib.GraphicsBlock
                Dim WallXs As Double
                girderLine = GriderClass.GetGirderLine(girderComp)

                ' The beam line is extended against the other beams in the same collection; when
                ' no line results the beam is skipped.
                girderLine = girder.GetExtendGirderLocation(girderLine, girderComp, colCrossGirder)

                If girderLine Is Nothing Then
                    Continue For

                Else
                    WallXs = GriderClass.GetGirderXS(girderLine, girderComp)

                End If

                ' The face from GetBottomFace supplies downheight and the face from GetTopFace
                ' supplies upheight; if either is missing both heights stay 0 and the IsCross test
                ' still runs with 0 and 0.
                Dim gbTopFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetBottomFace(girderComp, True)

                Dim gbBottomFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetTopFace(girderComp, True)

                If gbTopFace Is Nothing OrElse gbBottomFace Is Nothing Then
                Else


                    '1.获取构件和墙交点处的底标高与顶标高
                    Dim px As Double = pt.X / 304.8
                    Dim py As Double = pt.Y / 304.8

                    ' The face is evaluated at parameter (0.5, 0.5) only to obtain a reference
                    ' height around which the vertical probe is placed.
                    Dim midUv As New UV(0.5, 0.5)

                    Dim downz As Double = gbTopFace.Evaluate(midUv).Z

                    ' The probe spans 40 feet (12192 mm) above and below that height; with downz =
                    ' 9.8 it runs from z = 49.8 to z = -30.2, long enough to reach a face that
                    ' slopes across the plan point.
                    Dim startpt As XYZ = New XYZ(px, py, downz + 40)
                    Dim endpt As XYZ = New XYZ(px, py, downz - 40)

                    Dim vertiaLine As Autodesk.Revit.DB.Line = GeometryClass.CreateLine(startpt, endpt)

                    ' Planar faces go through the helper; any other face uses Face.Intersect and
                    ' takes the first hit only.
                    If TypeOf gbTopFace Is PlanarFace Then

                        Dim downPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbTopFace)

                        If downPt IsNot Nothing Then

                            ' Feet back to millimetres; assigning to an Integer rounds, e.g. 9.8
                            ' ft gives 2987.04 and is stored as 2987.
                            downheight = downPt.Z * 304.8

                        End If

                    Else

                        Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                        gbTopFace.Intersect(vertiaLine, resultArray)

                        If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                            downheight = resultArray.Item(0).XYZPoint.Z * 304.8
                        End If
                    End If

                    If TypeOf gbBottomFace Is PlanarFace Then

                        Dim upPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbBottomFace)

                        If upPt IsNot Nothing Then
                            upheight = upPt.Z * 304.8
                        End If
                    Else

                        Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                        gbBottomFace.Intersect(vertiaLine, resultArray)

                        If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                            upheight = resultArray.Item(0).XYZPoint.Z * 304.8
                        End If
                    End If
                End If


                ' A beam whose height range IsCross rejects is dropped; one that passes is further
                ' dropped when its line is a PolyLineBlock not parallel to the wall midline,
                ' unless the caller asked to include such vertical beams.
                If IsCross(CInt(wallUHeight), CInt(wallDHeight), upheight, downheight, 0) Then
                    If TypeOf girderLine Is CadLib.PolyLineBlock Then
                        If Not isContainVerticalGirder Then
                            If Not IsParallelObj(midline, girderLine) Then
                                Continue For
                            End If
                        End If
                    End If
                Else
                    Continue For
                End If

                Dim girderH As Integer = 0
                Dim girderX As Integer = 0

                ' Fills girderX and girderH by reference; only half of girderH is used, as the
                ' offset that turns the beam line into an outline.
                GetGriderHeight(m_doc, girderComp, girderX, girderH, m_app)

                Dim areaObj As CadLib.GraphicsBlock = GetAreaObj(girderLine, CInt(girderH / 2))

                If areaObj Is Nothing Then
                    Continue For
                End If

                ' The side lines come from the class's curEle, not from the beam, and are each
                ' checked against pt.
                Dim WallSideParallelMidLine() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
                Dim isSameLinePath As Boolean = False
                Dim isOnLine As Boolean = False

                For Each sideMidLine As GraphicsBlock In WallSideParallelMidLine
                    Dim ptSt As New PointDouble
                    Dim ptEnd As New PointDouble
                    If IsOnObjPath(sideMidLine, pt) Then
                        isOnLine = True
                    End If

                    If IsSamePoint(pt, ptSt) OrElse IsSamePoint(pt, ptEnd) Then
                        isSameLinePath = True
                    End If
                Next

                If isSameLinePath Then
                    Continue For
                End If

                ' A beam crossing the wall at an angle is dropped when pt lies on one of the side
                ' lines.
                If Not IsParallelObj(midline, girderLine) Then
                    If isOnLine Then
                        Continue For

                    End If
                End If

                ' Because non-parallel beams with pt on a side line were dropped just above, the
                ' isOnLine alternative here only admits beams parallel to the midline.
                If IsVisible(areaObj, pt) OrElse isOnLine Then
                    Dim levelGraphy As New LevelAreaGraphy
                    levelGraphy.areaGraphy = areaObj
                    levelGraphy.upheight = upheight
                    levelGraphy.downheight = downheight
                    levelGraphy.elem = girderComp
                    result.Add(levelGraphy)
                End If

            Next

        End If

        '查找交叉楼板
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each boardComp As Element In colCrossFloor
                ' A floor that is a FamilyInstance keeps coefficient 1; other floors get theirs
                ' from BoardClass.GetBoardXS.
                Dim boardCopyXs As Double = 1
                If Not TypeOf boardComp Is FamilyInstance Then
                    boardCopyXs = BoardClass.GetBoardXS(boardComp.Document, m_app, boardComp, False)
                End If

                ' The floor is considered when the caller's xs is 1 or its own coefficient differs
                ' from 1; e.g. xs = 0.5 with boardCopyXs = 1 skips the floor, while xs = 1 admits
                ' every floor.
                If Math.Abs(xs - 1) <= 0.0001 OrElse _
                Math.Abs(boardCopyXs - 1) >= PRECISION Then
                    Dim downheight As Integer = 0
                    Dim upheight As Integer = 0

                    ' These heights are kept unless the coefficient differs from 1 and both faces
                    ' are found, in which case the probe below replaces them.
                    GetBoardAbsoluteUDHeight(m_doc, boardComp, upheight, downheight)

                    ' The host-object face helper is tried first and the generic face search is
                    ' the fallback, for the bottom face here and for the top face below.
                    Dim boardTopFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetHostObjectBottomFace(boardComp)

                    If boardTopFace Is Nothing Then
                        boardTopFace = CalcGeometry3D.GetBottomFace(boardComp, True)
                    End If

                    Dim boardBottomFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetHostObjectTopFace(boardComp)

                    If boardBottomFace Is Nothing Then
                        boardBottomFace = CalcGeometry3D.GetTopFace(boardComp, True)
                    End If
                    If Math.Abs(boardCopyXs - 1) > 0.0000001 AndAlso boardTopFace IsNot Nothing AndAlso _
                        boardBottomFace IsNot Nothing Then
                        '1.获取构件和墙交点处的底标高与顶标高
                        Dim px As Double = pt.X / 304.8
                        Dim py As Double = pt.Y / 304.8

                        Dim midUv As New UV(0.5, 0.5)

                        ' Same probe as for beams: 40 feet either side of the face's mid-parameter
                        ' height, hit values converted back to whole millimetres.
                        Dim downz As Double = boardTopFace.Evaluate(midUv).Z

                        Dim startpt As XYZ = New XYZ(px, py, downz + 40)
                        Dim endpt As XYZ = New XYZ(px, py, downz - 40)

                        Dim vertiaLine As Autodesk.Revit.DB.Line = GeometryClass.CreateLine(startpt, endpt)

                        If TypeOf boardTopFace Is PlanarFace Then

                            Dim downPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, CType(boardTopFace, Autodesk.Revit.DB.PlanarFace))

                            If downPt IsNot Nothing Then

                                downheight = downPt.Z * 304.8

                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            boardTopFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                downheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If

                        End If

                        If TypeOf boardBottomFace Is PlanarFace Then

                            Dim upPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, CType(boardBottomFace, Autodesk.Revit.DB.PlanarFace))

                            If upPt IsNot Nothing Then
                                upheight = upPt.Z * 304.8
                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            boardBottomFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                upheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If
                        End If
                    End If
                    ' Floors are filtered by height only after the optional probe, so they are
                    ' judged by the refined heights when those exist.
                    If Not IsCross(CInt(wallUHeight), CInt(wallDHeight), upheight, downheight, 0) Then
                        Continue For
                    End If

                    ' Floors use their bottom outline and are accepted by overlap with the
                    ' caller's areaGraphy, not by visibility from pt.
                    Dim areaObj As CadLib.GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(boardComp)

                    If areaObj IsNot Nothing Then

                        If IsOverGraphy1(areaGraphy, areaObj) Then

                            Dim levelGraphy As New LevelAreaGraphy

                            levelGraphy.areaGraphy = areaObj
                            levelGraphy.upheight = upheight
                            levelGraphy.downheight = downheight
                            levelGraphy.elem = boardComp

                            result.Add(levelGraphy)

                            Dim hole As Collection = girder.GetHoleObj(m_doc, m_app, boardComp)

                            If hole IsNot Nothing AndAlso hole.Count > 0 Then
                                For Each obj As CadLib.GraphicsBlock In hole
                                    If IsOverGraphy1(areaGraphy, obj) Then
                                        Dim tGraphy As New LevelAreaGraphy
                                        tGraphy.areaGraphy = obj
                                        tGraphy.upheight = upheight
                                        tGraphy.downheight = downheight
                                        tGraphy.elem = boardComp
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '查找交叉构造柱
        If colCrossQWall IsNot Nothing AndAlso colCrossQWall.Count > 0 Then
            ' The outline of poleOrwall is computed once per call, before the loop, and every
            ' column outline is compared with it.
            Dim poleArea As CadLib.GraphicsBlock = Nothing

            GetComponentAreaGraphy(m_doc, m_app, poleOrwall, poleArea)

            For Each obj As Element In colCrossQWall
                Dim downheight As Double = 0
                Dim upheight As Double = 0

                Dim pLineGraphy As CadLib.GraphicsBlock
                ' Elements with no line graphic are skipped entirely.
                pLineGraphy = GetComponentLineGraphy(m_doc, m_app, obj)

                If pLineGraphy IsNot Nothing Then

                    Dim girderXs As Double
                    girderXs = GriderClass.GetGirderXS(pLineGraphy, obj)

                    Dim gbTopFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetBottomFace(obj, True)

                    Dim gbBottomFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetTopFace(obj, True)

                    ' If either face is missing, upheight and downheight stay 0 and the IsCross
                    ' test below runs with those values.
                    If gbTopFace IsNot Nothing AndAlso gbBottomFace IsNot Nothing Then

                        '1.获取构件和墙交点处的底标高与顶标高
                        Dim px As Double = pt.X / 304.8
                        Dim py As Double = pt.Y / 304.8

                        Dim midUv As New UV(0.5, 0.5)

                        Dim downz As Double = gbTopFace.Evaluate(midUv).Z

                        Dim startpt As XYZ = New XYZ(px, py, downz + 40)
                        Dim endpt As XYZ = New XYZ(px, py, downz - 40)

                        Dim vertiaLine As Autodesk.Revit.DB.Line = GeometryClass.CreateLine(startpt, endpt)

                        If TypeOf gbTopFace Is PlanarFace Then

                            Dim downPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbTopFace)

                            If downPt IsNot Nothing Then

                                downheight = downPt.Z * 304.8

                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            gbTopFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                downheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If
                        End If

                        If TypeOf gbBottomFace Is PlanarFace Then

                            Dim upPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbBottomFace)

                            If upPt IsNot Nothing Then

                                upheight = upPt.Z * 304.8
                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            gbBottomFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                upheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If
                        End If
                    End If


                    ' Heights here are Doubles and are converted with CInt only for the
                    ' comparison; the stored entry keeps the Double values.
                    If IsCross(CInt(wallUHeight), CInt(wallDHeight), CInt(upheight), CInt(downheight), 0) Then
                        Dim isSameLinePath As Boolean = False

                        Dim wallPlyByType As Double = GetWallPlyByType(m_doc, obj)
                        ' The outline is the element's line offset by half the thickness of its
                        ' own wall type.
                        Dim areaObj As GraphicsBlock = GetAreaObj(pLineGraphy, CInt(wallPlyByType / 2))

                        If areaObj IsNot Nothing Then
                            Dim isOnLine As Boolean = False
                            ' Side lines are taken from the column element itself, unlike the beam
                            ' loop which uses curEle.
                            Dim WallSideParallelMidLine() As GraphicsBlock = GetWallSideParallelMidLine(obj, False)

                            For Each sideMidLine As GraphicsBlock In WallSideParallelMidLine
                                Dim ptSt As New PointDouble
                                Dim ptEnd As New PointDouble

                                If IsOnObjPath(sideMidLine, pt) Then
                                    isOnLine = True
                                End If

                                If IsSamePoint(pt, ptSt) OrElse IsSamePoint(pt, ptEnd) Then
                                    isSameLinePath = True
                                End If
                            Next
                            ' A column must be visible from pt; if its outline also overlaps
                            ' poleArea it is kept only when pt is not on one of its side lines,
                            ' otherwise it is kept regardless.
                            If IsVisible(areaObj, pt) Then
                                If IsOverGraphy1(poleArea, areaObj) Then
                                    If Not isOnLine Then
                                        Dim levelGraphy As New LevelAreaGraphy

                                        levelGraphy.areaGraphy = areaObj
                                        levelGraphy.upheight = upheight
                                        levelGraphy.downheight = downheight
                                        levelGraphy.elem = obj
                                        result.Add(levelGraphy)
                                    End If
                                Else
                                    Dim levelGraphy As New LevelAreaGraphy

                                    levelGraphy.areaGraphy = areaObj
                                    levelGraphy.upheight = upheight
                                    levelGraphy.downheight = downheight
                                    levelGraphy.elem = obj

                                    result.Add(levelGraphy)
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        End If
        '查找交叉的墙
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count > 0 Then
            Dim poleArea As CadLib.GraphicsBlock = Nothing

            GetComponentAreaGraphy(m_doc, m_app, poleOrwall, poleArea)

            ' Crossing walls follow the column path: line graphic, face probe, IsCross, then an
            ' outline offset by half their type thickness.
            For Each obj As Element In colCrossTWall
                Dim downheight As Double = 0
                Dim upheight As Double = 0

                Dim pLineGraphy As CadLib.GraphicsBlock
                pLineGraphy = GetComponentLineGraphy(m_doc, m_app, obj)

                If pLineGraphy IsNot Nothing Then

                    Dim girderXs As Double
                    girderXs = GriderClass.GetGirderXS(pLineGraphy, obj)

                    Dim gbTopFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetBottomFace(obj, True)

                    Dim gbBottomFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetTopFace(obj, True)

                    If gbTopFace IsNot Nothing AndAlso gbBottomFace IsNot Nothing Then


                        '1.获取构件和墙交点处的底标高与顶标高
                        Dim px As Double = pt.X / 304.8
                        Dim py As Double = pt.Y / 304.8

                        Dim midUv As New UV(0.5, 0.5)

                        Dim downz As Double = gbTopFace.Evaluate(midUv).Z

                        Dim startpt As XYZ = New XYZ(px, py, downz + 40)
                        Dim endpt As XYZ = New XYZ(px, py, downz - 40)

                        Dim vertiaLine As Autodesk.Revit.DB.Line = GeometryClass.CreateLine(startpt, endpt)

                        If TypeOf gbTopFace Is PlanarFace Then

                            Dim downPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbTopFace)

                            If downPt IsNot Nothing Then

                                downheight = downPt.Z * 304.8

                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            gbTopFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                downheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If
                        End If

                        If TypeOf gbBottomFace Is PlanarFace Then

                            Dim upPt As XYZ = CalcGeometry3D.GetLineIntersectionPlanarFace(vertiaLine, gbBottomFace)

                            If upPt IsNot Nothing Then

                                upheight = upPt.Z * 304.8
                            End If

                        Else

                            Dim resultArray As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                            gbBottomFace.Intersect(vertiaLine, resultArray)

                            If resultArray IsNot Nothing AndAlso resultArray.Size > 0 Then
                                upheight = resultArray.Item(0).XYZPoint.Z * 304.8
                            End If
                        End If
                    End If


                    If IsCross(CInt(wallUHeight), CInt(wallDHeight), CInt(upheight), CInt(downheight), 0) Then
                        Dim isSameLinePath As Boolean = False

                        Dim wallPlyByType As Double = GetWallPlyByType(m_doc, obj)
                        Dim areaObj As GraphicsBlock = GetAreaObj(pLineGraphy, CInt(wallPlyByType / 2))

                        If areaObj IsNot Nothing Then
                            Dim isOnLine As Boolean = False
                            Dim WallSideParallelMidLine() As GraphicsBlock = GetWallSideParallelMidLine(obj, False)

                            For Each sideMidLine As GraphicsBlock In WallSideParallelMidLine
                                Dim ptSt As New PointDouble
                                Dim ptEnd As New PointDouble

                                If IsOnObjPath(sideMidLine, pt) Then
                                    isOnLine = True
                                End If

                                If IsSamePoint(pt, ptSt) OrElse IsSamePoint(pt, ptEnd) Then
                                    isSameLinePath = True
                                End If
                            Next
                            ' Unlike columns, a crossing wall is rejected whenever pt lies on one
                            ' of its side lines, with no overlap test.
                            If Not isOnLine AndAlso IsVisible(areaObj, pt) Then
                                Dim levelGraphy As New LevelAreaGraphy

                                levelGraphy.areaGraphy = areaObj
                                levelGraphy.upheight = upheight
                                levelGraphy.downheight = downheight
                                levelGraphy.elem = obj

                                result.Add(levelGraphy)
                            End If
                        End If
                    End If
                End If

            Next
        End If
        If colCrossMCD IsNot Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each objMCD As Element In colCrossMCD
                ' The outline width comes from the host's type thickness, stored as an Integer, so
                ' t / 2 is half of the rounded value.
                Dim t As Integer = 0
                Dim Host As Element = Nothing
                ' Only FamilyInstance and Opening elements yield a host; any other element, or one
                ' with no host, is skipped.
                If TypeOf objMCD Is FamilyInstance Then
                    Host = CType(objMCD, FamilyInstance).Host
                ElseIf TypeOf objMCD Is Opening Then
                    Host = CType(objMCD, Opening).Host
                End If

                If Host IsNot Nothing Then
                    t = GetWallPlyByType(m_doc, Host)

                    Dim downheight As Double = 0
                    Dim upheight As Double = 0

                    ' Fills downheight and upheight by reference before the element is tested with
                    ' IsCross.
                    GetMCDRealUDHeight(m_doc, objMCD, downheight, upheight)
                    If IsCross(CInt(downheight), CInt(upheight), CInt(wallUHeight), CInt(wallDHeight), 0) Then
                        ' Elements of class "桥接" may produce several line pieces, each carrying
                        ' its own heights, and each piece is turned into a separate entry.
                        If GetComponentClassName(objMCD, objMCD.Document) = "桥接" Then
                            Dim mlcLocation As Collection = ConstructMLCLocation(m_doc, objMCD)
                            ' Each piece is widened by half the host thickness and kept only when
                            ' it overlaps the caller's areaGraphy.
                            For Each objLine As LevelLineGraphy In mlcLocation
                                Dim tGraphy As GraphicsBlock
                                tGraphy = GetAreaObj(objLine.lineGraphy, CInt(t / 2))
                                If tGraphy IsNot Nothing AndAlso _
                                    IsOverGraphy1(areaGraphy, tGraphy) Then
                                    Dim levelGraphy As New LevelAreaGraphy
                                    levelGraphy.areaGraphy = tGraphy
                                    levelGraphy.upheight = objLine.upheight
                                    levelGraphy.downheight = objLine.downheight
                                    levelGraphy.elem = objMCD
                                    result.Add(levelGraphy)
                                End If
                            Next
                            ' Skips the single-outline path below for this element.
                            Continue For
                        Else
                            Dim holeLocation As GraphicsBlock = Nothing
                            ' Openings and door or window instances use different location
                            ' builders, but both yield one line that is widened by half the host
                            ' thickness.
                            If TypeOf objMCD Is Opening Then
                                holeLocation = ConstructHoleLocation(m_doc, objMCD)
                            Else
                                holeLocation = ConstructDoorWindowLocation(m_doc, objMCD)
                            End If
                            If holeLocation IsNot Nothing Then
                                Dim tGraphy As GraphicsBlock
                                tGraphy = GetAreaObj(holeLocation, CInt(t / 2))
                                ' Openings are accepted by overlap with the caller's areaGraphy,
                                ' as floors are, rather than by visibility from pt.
                                If tGraphy IsNot Nothing AndAlso _
                                    IsOverGraphy1(areaGraphy, tGraphy) Then
                                    Dim levelGraphy As New LevelAreaGraphy
                                    levelGraphy.areaGraphy = tGraphy
                                    levelGraphy.upheight = downheight
                                    levelGraphy.downheight = upheight
                                    levelGraphy.elem = objMCD
                                    result.Add(levelGraphy)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Entries appear grouped in the order beams, floors, columns, crossing walls, then
        ' openings, each group in its input collection's order.
        Return result

    End Function
#End Region


End Class
