' Collects, for one host element, the level-line segments that fall on crossing floors, floor
' holes, girders, precomputed girder records, stair landings, pole areas and line records, and
' returns them as OverObjClass items. Most sources go through the same steps: their height band is
' tested against the host band with IsCross, their plan area is overlapped with lineGraphy, and
' the pieces are filtered against the host's own area before being stored with a fixed priority
' number. Stored items go both to the returned list and to the ByRef wallGirderBoardLineParam,
' except floor-hole pieces, which go to colFloorHoleLevelGraphy and the ByRef list only. Items
' from poleWallGirderLineParam are appended last with priority 1. The method reads class state
' such as m_doc, m_app, CadObj, curEle and strAreaType, so these must be set before it is called.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports Autodesk.Revit.UI
Imports CptLib
Imports Autodesk.Revit.ApplicationServices

Imports Autodesk.Revit.DB.Events

Imports ComponentProper
Imports BaseControlLib
Imports CommonLib
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports ComponentLib
Imports ComponentLib.GeometryClass
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib


Partial Public Class PoleClass
    Inherits BaseGraphy
    '返回带梁，板的楼层交线图
    Public Function GetLevelLineGraphyWithGirderAndBoard1(ByVal host As Element, ByVal xs As Double, _
                                                          ByVal hostUpheight As Double, ByVal hostDownheight As Double, _
                                                          ByVal mbGirderCondition As Double, _
                                                          ByVal lineGraphy As GraphicsBlock, _
                                                          ByVal poleWallGirderLineParam As List(Of OverObjClass), _
                                                          ByVal colPoleParam As Collection, _
                                                          ByVal colLJYParam As Collection, _
                                                          ByVal colCrossFloor As Collection, _
                                                          ByVal colCrossGirder As Collection, _
                                                          ByVal colCrossRFQGirder As List(Of GirderInfo), _
                                                          ByVal colCrossStairs As Collection, _
                                                          ByVal isCalcBoardEdgeOverlay As Boolean, _
                                                          ByVal isCalcGirderEdgeOverlay As Boolean, _
                                                          ByRef wallGirderBoardLineParam As List(Of OverObjClass), _
                                                          ByRef colFloorHoleLevelGraphy As List(Of OverObjClass)) As List(Of OverObjClass)
        ' allGraphy holds only the items produced during this call plus the appended pole/wall
        ' items, and it is returned, possibly empty, on every exit path.
        Dim allGraphy As New List(Of OverObjClass)
        ' The ByRef output is created only when the caller passes Nothing, so the caller's
        ' existing entries are kept and new items are appended after them; the hole list, by
        ' contrast, is always replaced with a fresh list.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New List(Of OverObjClass)
        End If
        colFloorHoleLevelGraphy = New List(Of OverObjClass)
        ' The early return fires only when all six cross collections are Nothing or empty; both
        ' ByRef lists are already non-null at this point, so callers can use them without a null
        ' check.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0 Then
                    If colLJYParam Is Nothing OrElse colLJYParam.Count = 0 Then
                        If colPoleParam Is Nothing OrElse colPoleParam.Count = 0 Then
                            If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then
                                Return allGraphy
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Dim hostLineGraphy As GraphicsBlock = Nothing
        ' The host's plan area, returned through the ByRef argument, is the reference for every
        ' later IsOverGraphy1 and IsOnObjPath test; without it nothing can be filtered, so the
        ' method returns the empty list.
        GetComponentAreaGraphy(m_doc, m_app, host, hostLineGraphy)
        If hostLineGraphy Is Nothing Then
            Return allGraphy
        End If

        Dim hostName As String = String.Empty
        hostName = GetComponentClassName(host, m_doc, UserControlSetFloorH.KeyValue.到梁板底)
        Dim clsJudge As New Judgement
        Dim clsGrider As New GriderClass

        '得到所有梁在楼层线上板
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then

            ' Floor pass: each crossing board gets its thickness, its own xs value and its bottom
            ' and top faces up front, because the later height refinement probes those faces.
            For Each ent As Element In colCrossFloor
                Dim curFloorPly As Double = GetBoardPlyByType(m_doc, ent)
                Dim xsFloor As Double = BoardClass.GetBoardXS(m_doc, m_app, ent, False)
                Dim hostBottomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(ent)
                Dim hostTopFace As Face = CalcGeometry3D.GetHostObjectTopFace(ent)
                ' A board is processed when the host's xs is 1 within 0.0001, or when the board's
                ' solid intersects the current element and the board's own xs differs from 1;
                ' otherwise it is skipped entirely.
                If Math.Abs(xs - 1.0) <= 0.0001 OrElse _
                    (IsSolidIntersect(ent, Me.curEle, True) AndAlso Math.Abs(xsFloor - 1.0) >= 0.0001) Then

                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    GetBoardAbsoluteUDHeight(m_doc, ent, upHeight, downHeight)
                    ' spec marks a board whose thickness differs from its absolute top-to-bottom
                    ' span by more than 1. For example, a thickness of 120 with heights 3000 and
                    ' 2850 gives a span of 150, a difference of 30, so spec is True, which for
                    ' Floor elements triggers per-piece height probing later.
                    Dim spec As Boolean = False
                    '变截面
                    If Math.Abs(curFloorPly - (upHeight - downHeight)) > 1 Then
                        spec = True
                    End If
                    ' Only boards whose absolute band crosses the host band go on; overlapping the
                    ' level line with the board's bottom area gives overlayResult1, and Nothing
                    ' there means the board contributes nothing.
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight, 0) Then
                        Dim entLineGraphy As GraphicsBlock = GetBoardBottomAreaObj(ent)
                        If entLineGraphy IsNot Nothing Then
                            Dim overlayResult1() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, lineGraphy, entLineGraphy, overlayResult1)
                            If overlayResult1 IsNot Nothing Then
                                ' Hole handling: for each hole of the board, the level line is
                                ' overlapped with the hole outline, and hole pieces are recorded
                                ' only when the host area itself overlaps that hole.
                                Dim colHoleLineGraphy As Collection = clsGrider.GetHoleObj(m_doc, m_app, ent)

                                If colHoleLineGraphy IsNot Nothing AndAlso colHoleLineGraphy.Count > 0 Then
                                    Dim colHoleObj As New List(Of GraphicsBlock)
                                    For Each holeObj As GraphicsBlock In colHoleLineGraphy
                                        Dim overlayResult2() As GraphicsBlock = Nothing
                                        GetOverObj1Graphy(CadObj, lineGraphy, holeObj, overlayResult2)
                                        If overlayResult2 IsNot Nothing Then
                                            If OverlayClass.IsOverGraphy1(hostLineGraphy, holeObj) Then
                                                For Each subHoleObj As GraphicsBlock In overlayResult2
                                                    ' Pieces lying on the hole's own outline path are
                                                    ' dropped. The rest are stored with priority 4 in
                                                    ' the hole list and the ByRef list, but not in
                                                    ' allGraphy, and are also kept in colHoleObj so they
                                                    ' can be cut out of the board pieces below.
                                                    If OverlayClass.IsOnObjPath(holeObj, subHoleObj) Then
                                                        Continue For
                                                    End If

                                                    Dim objGraphy As New OverObjClass
                                                    objGraphy.obj = subHoleObj
                                                    objGraphy.upHeight = upHeight
                                                    objGraphy.downHeight = downHeight
                                                    objGraphy.id = ent.Id.IntegerValue
                                                    objGraphy.priority = 4
                                                    colFloorHoleLevelGraphy.Add(objGraphy)
                                                    wallGirderBoardLineParam.Add(objGraphy)

                                                    colHoleObj.Add(subHoleObj)
                                                Next
                                            End If

                                        End If
                                    Next

                                    ' GetNotOverPart reduces each board piece to the parts not
                                    ' covered by the hole pieces. All remainders are gathered in
                                    ' resultArray, which grows by one slot per added element
                                    ' through ReDim Preserve.
                                    If colHoleObj.Count > 0 Then
                                        Dim bigArray() As GraphicsBlock = colHoleObj.ToArray()
                                        Dim smallArray() As GraphicsBlock = Nothing
                                        Dim resultArray() As GraphicsBlock = Nothing
                                        For Each Line1 As GraphicsBlock In overlayResult1
                                            GetNotOverPart(Line1, bigArray, smallArray)
                                            If smallArray IsNot Nothing Then
                                                For Each objLine As GraphicsBlock In smallArray
                                                    If resultArray Is Nothing Then
                                                        ReDim resultArray(0)
                                                    Else
                                                        ReDim Preserve resultArray(resultArray.Length)
                                                    End If
                                                    resultArray(resultArray.Length - 1) = objLine
                                                Next
                                            End If
                                        Next

                                        ' The board pieces are replaced by the remainders. When
                                        ' nothing remains, Continue For here moves on to the next
                                        ' board, because the piece loop has already closed.
                                        overlayResult1 = resultArray
                                        If overlayResult1 Is Nothing Then
                                            Continue For
                                        End If
                                    End If
                                End If
                                '板自身与本身进行重叠
                                If OverlayClass.IsOverGraphy1(hostLineGraphy, entLineGraphy) Then
                                    ' When the host area overlaps the board and board-edge overlay
                                    ' is off, rostGraphy receives the parts of the board area not
                                    ' covered by the host, and a piece survives only if it
                                    ' overlaps at least one of those parts. When rostGraphy stays
                                    ' Nothing, no piece is filtered out.
                                    Dim rostGraphy() As GraphicsBlock = Nothing
                                    If Not isCalcBoardEdgeOverlay Then
                                        GetNotOverGraphy1(CadObj, entLineGraphy, hostLineGraphy, rostGraphy)
                                    End If

                                    For Each Line1 As GraphicsBlock In overlayResult1
                                        If Not isCalcBoardEdgeOverlay AndAlso rostGraphy IsNot Nothing Then

                                            Dim bOverList As Boolean = True

                                            For Each rst As GraphicsBlock In rostGraphy
                                                If OverlayClass.IsOverGraphy(rst, Line1) Then
                                                    bOverList = False
                                                    Exit For
                                                End If
                                            Next
                                            '如果缝隙处没有重叠梁，则不生成对象
                                            If bOverList Then
                                                Continue For
                                            End If
                                        End If
                                        ' Height refinement applies only to Floor elements whose
                                        ' xs is not 1 or that are marked spec; other boards keep
                                        ' the heights read from GetBoardAbsoluteUDHeight.
                                        If TypeOf ent Is Floor Then
                                            If Math.Abs(xsFloor - 1.0) > 0.0001 OrElse spec Then
                                                Dim begPt As PointDouble
                                                Dim endPt As PointDouble
                                                Line1.GetBegEndPoint(begPt, endPt)

                                                ' The piece's midpoint is converted from millimetres
                                                ' to feet by dividing by 304.8. It is paired with
                                                ' the Z of the bottom face at parameter (0.5, 0.5)
                                                ' to build a vertical probe line reaching 40 feet
                                                ' above and below that point.
                                                Dim pointX As Double = (begPt.X + endPt.X) / 2 / 304.8
                                                Dim pointY As Double = (begPt.Y + endPt.Y) / 2 / 304.8
                                                Dim pointZ As Double = hostBottomFace.Evaluate(New UV(0.5, 0.5)).Z

                                                Dim xyzPoint1 As New XYZ(pointX, pointY, pointZ + 40)
                                                Dim xyzPoint2 As New XYZ(pointX, pointY, pointZ - 40)
                                                Dim checkLine As Line = CreateLine(xyzPoint1, xyzPoint2)

                                                Dim bottomIntersect As IntersectionResultArray = Nothing
                                                Dim topInstersect As IntersectionResultArray = Nothing
                                                ' When the probe hits both faces, the first hit on
                                                ' each face gives the new bottom and top heights in
                                                ' millimetres, rounded to whole numbers because
                                                ' upHeight and downHeight are Integer. These
                                                ' variables are shared by all pieces of the same
                                                ' board, so a value set here carries over to later
                                                ' pieces whose probe misses.
                                                hostBottomFace.Intersect(checkLine, bottomIntersect)
                                                hostTopFace.Intersect(checkLine, topInstersect)
                                                If bottomIntersect IsNot Nothing AndAlso bottomIntersect.Size > 0 AndAlso _
                                                   topInstersect IsNot Nothing AndAlso topInstersect.Size > 0 Then
                                                    downHeight = bottomIntersect(0).XYZPoint.Z * 304.8
                                                    upHeight = topInstersect(0).XYZPoint.Z * 304.8
                                                End If
                                                ' After refinement the piece is dropped if its local
                                                ' band no longer crosses the host band; for example,
                                                ' a host band of 3000 to 2800 against a probed band
                                                ' of 2700 to 2550 fails.
                                                If Not IsCross(hostUpheight, hostDownheight, upHeight, downHeight, 0) Then
                                                    Continue For
                                                End If

                                            End If
                                        End If

                                        ' Kept board pieces are stored with priority 4 and the
                                        ' board's element id in both allGraphy and the ByRef list.
                                        Dim objGraphy As New OverObjClass
                                        objGraphy.obj = Line1
                                        objGraphy.upHeight = upHeight
                                        objGraphy.downHeight = downHeight
                                        objGraphy.id = ent.Id.IntegerValue
                                        objGraphy.priority = 4
                                        allGraphy.Add(objGraphy)
                                        wallGirderBoardLineParam.Add(objGraphy)

                                    Next

                                Else
                                    ' When the host area does not overlap the board, no edge
                                    ' filtering is done, and every piece goes through the same
                                    ' height refinement and storage as above.
                                    For Each Line1 As GraphicsBlock In overlayResult1
                                        If TypeOf ent Is Floor Then
                                            If Math.Abs(xsFloor - 1.0) > 0.0001 OrElse spec Then
                                                Dim begPt As PointDouble
                                                Dim endPt As PointDouble
                                                Line1.GetBegEndPoint(begPt, endPt)

                                                Dim pointX As Double = (begPt.X + endPt.X) / 2 / 304.8
                                                Dim pointY As Double = (begPt.Y + endPt.Y) / 2 / 304.8
                                                Dim pointZ As Double = hostBottomFace.Evaluate(New UV(0.5, 0.5)).Z

                                                Dim xyzPoint1 As New XYZ(pointX, pointY, pointZ + 40)
                                                Dim xyzPoint2 As New XYZ(pointX, pointY, pointZ - 40)
                                                Dim checkLine As Line = CreateLine(xyzPoint1, xyzPoint2)

                                                Dim bottomIntersect As IntersectionResultArray = Nothing
                                                Dim topInstersect As IntersectionResultArray = Nothing
                                                hostBottomFace.Intersect(checkLine, bottomIntersect)
                                                hostTopFace.Intersect(checkLine, topInstersect)
                                                If bottomIntersect IsNot Nothing AndAlso bottomIntersect.Size > 0 AndAlso _
                                                   topInstersect IsNot Nothing AndAlso topInstersect.Size > 0 Then
                                                    downHeight = bottomIntersect(0).XYZPoint.Z * 304.8
                                                    upHeight = topInstersect(0).XYZPoint.Z * 304.8
                                                End If
                                                If Not IsCross(hostUpheight, hostDownheight, upHeight, downHeight, 0) Then
                                                    Continue For
                                                End If


                                            End If
                                        End If

                                        Dim objGraphy As New OverObjClass
                                        objGraphy.obj = Line1
                                        objGraphy.upHeight = upHeight
                                        objGraphy.downHeight = downHeight
                                        objGraphy.id = ent.Id.IntegerValue
                                        objGraphy.priority = 4
                                        allGraphy.Add(objGraphy)
                                        wallGirderBoardLineParam.Add(objGraphy)
                                    Next
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            ' Girder pass: faces are fetched once per girder for the per-piece height probe.
            ' xsGirder stays 1.0 unless the girder has a curve location, from which GetGirderXS
            ' computes it.
            For Each ent As Element In colCrossGirder
                Dim xsGirder As Double = 1.0
                Dim bottomFace As Face = CalcGeometry3D.GetBottomFace(ent, True)
                Dim topFace As Face = CalcGeometry3D.GetTopFace(ent, True)

                If TypeOf ent.Location Is LocationCurve Then
                    xsGirder = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, ent), ent)
                End If
                ' A girder is processed when the host's xs is 1 within 0.0001 or when the girder's
                ' own xs differs from 1.
                If Math.Abs(xs - 1.0) <= 0.0001 OrElse Math.Abs(xsGirder - 1.0) >= 0.0001 Then
                    Dim girderHeight As Double = 0.0
                    Dim girderWidth As Double = 0.0
                    ' Girders whose width times height, minus mbGirderCondition, is under 1000 are
                    ' skipped. For example, 200 by 500 gives 100000, so a condition of 99500
                    ' leaves 500 and the girder is dropped.
                    MemoryProperDataClass.GetGriderHeight(m_doc, ent, girderWidth, girderHeight, Nothing)
                    '梁面积小于条件则不输出
                    If girderWidth * girderHeight - mbGirderCondition < 1000 Then
                        Continue For
                    End If

                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    ' With xsGirder equal to 1, the absolute heights come from
                    ' GetQFAbsoluteUDHeight, which takes the lower height before the upper one.
                    If Math.Abs(xsGirder - 1.0) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, ent, downHeight, upHeight)
                    Else
                        Dim girderWidthLocal As Double = 0.0
                        GetGriderHeight(m_doc, ent, girderWidthLocal, 0, Nothing)
                        ' Otherwise the band comes from the girder's bounding box in millimetres.
                        ' When girderWidthLocal is 0 the full box span is used; otherwise a band
                        ' of that size is centred on the box's mid-height. Example: box top 3000,
                        ' bottom 2400 and value 200 give upHeight (3000+2400+200)/2 = 2800 and
                        ' downHeight 2600.
                        Dim girderBox As BoundingBoxXYZ = ent.BoundingBox(m_doc.GetElement(ent.OwnerViewId))
                        Dim _girderWidth As Double = girderBox.Max.Z * 304.8
                        Dim girderHeightLocal As Double = girderBox.Min.Z * 304.8
                        If girderWidthLocal = 0 Then
                            upHeight = _girderWidth
                            downHeight = girderHeightLocal
                        Else
                            upHeight = (_girderWidth + girderHeightLocal + girderWidthLocal) / 2
                            downHeight = (_girderWidth + girderHeightLocal - girderWidthLocal) / 2
                        End If

                    End If

                    If IsCross(upHeight, downHeight, hostUpheight, hostDownheight, 0) Then
                        ' The girder's line graphic is used as is, or, when board-edge overlay is
                        ' on, rebuilt by ConstructBigGirderLocationGraphy using the whole crossing
                        ' girder collection.
                        Dim entLineGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, ent)
                        If isCalcBoardEdgeOverlay Then
                            entLineGraphy = GirderBase.ConstructBigGirderLocationGraphy(ent, entLineGraphy, colCrossGirder, Nothing, False)
                        End If

                        '得到梁的面积图元
                        If entLineGraphy IsNot Nothing Then
                            Dim girderHeightLocal As Integer = 0
                            GetGriderHeight(m_doc, ent, Nothing, girderHeightLocal, m_app)
                            ' The plan area is built from the line graphic, with half of the
                            ' height value read from GetGriderHeight as the offset argument. The
                            ' level line is then overlapped with that area to give the candidate
                            ' pieces.
                            Dim girderAreaGraphy As GraphicsBlock = GetAreaObj(entLineGraphy, girderHeightLocal / 2)
                            If girderAreaGraphy IsNot Nothing Then
                                Dim overlayResult1() As GraphicsBlock = Nothing
                                GetOverObj1Graphy(CadObj, lineGraphy, girderAreaGraphy, overlayResult1)
                                '获得所有重叠的线
                                If overlayResult1 IsNot Nothing Then
                                    If OverlayClass.IsOverGraphy1(hostLineGraphy, girderAreaGraphy) Then
                                        For Each Line1 As GraphicsBlock In overlayResult1
                                            ' With girder-edge overlay off, pieces on the girder
                                            ' area's outline are removed. In the 到梁板底 mode a piece
                                            ' is removed only if it lies both on one of the
                                            ' host-girder overlap parts and on the girder outline;
                                            ' in any other mode, lying on the girder outline alone
                                            ' removes it.
                                            If Not isCalcGirderEdgeOverlay Then

                                                If strAreaType = UserControlSetFloorH.KeyValue.到梁板底 Then
                                                    Dim rostGraphy() As GraphicsBlock = Nothing
                                                    GetOverGraphy(CadObj, hostLineGraphy, girderAreaGraphy, rostGraphy)

                                                    '无论如何都计算，为了和梁的边缘重叠避免（及时不考虑与自身重叠，也不考虑与梁边缘重叠），不能排除梁与其它梁有重叠的情况
                                                    If rostGraphy IsNot Nothing AndAlso rostGraphy.Count <> 0 Then
                                                        Dim bIsOver As Boolean = False
                                                        For Each line2 As GraphicsBlock In rostGraphy
                                                            If OverlayClass.IsOnObjPath(line2, Line1) Then
                                                                bIsOver = True
                                                                Exit For
                                                            End If
                                                        Next
                                                        If bIsOver AndAlso OverlayClass.IsOnObjPath(girderAreaGraphy, Line1) Then
                                                            Continue For
                                                        End If

                                                    End If
                                                Else
                                                    If OverlayClass.IsOnObjPath(girderAreaGraphy, Line1) Then
                                                        Continue For
                                                    End If
                                                End If

                                            End If
                                            ' Unlike the floor pass, the girder probe runs for
                                            ' every piece whenever both faces were found. It uses
                                            ' the same midpoint, 40-foot probe and rounding as for
                                            ' boards, and heights carry over between pieces of one
                                            ' girder in the same way.
                                            If bottomFace IsNot Nothing AndAlso topFace IsNot Nothing Then
                                                Dim begPt As PointDouble
                                                Dim endPt As PointDouble
                                                Line1.GetBegEndPoint(begPt, endPt)

                                                Dim pointX As Double = (begPt.X + endPt.X) / 2 / 304.8
                                                Dim pointY As Double = (begPt.Y + endPt.Y) / 2 / 304.8
                                                Dim pointZ As Double = bottomFace.Evaluate(New UV(0.5, 0.5)).Z

                                                Dim xyzPoint1 As New XYZ(pointX, pointY, pointZ + 40)
                                                Dim xyzPoint2 As New XYZ(pointX, pointY, pointZ - 40)
                                                Dim checkLine As Line = CreateLine(xyzPoint1, xyzPoint2)

                                                Dim bottomIntersect As IntersectionResultArray = Nothing
                                                Dim topInstersect As IntersectionResultArray = Nothing
                                                bottomFace.Intersect(checkLine, bottomIntersect)
                                                topFace.Intersect(checkLine, topInstersect)
                                                If bottomIntersect IsNot Nothing AndAlso bottomIntersect.Size > 0 AndAlso _
                                                   topInstersect IsNot Nothing AndAlso topInstersect.Size > 0 Then
                                                    downHeight = bottomIntersect(0).XYZPoint.Z * 304.8
                                                    upHeight = topInstersect(0).XYZPoint.Z * 304.8
                                                End If

                                                If Not IsCross(hostUpheight, hostDownheight, upHeight, downHeight, 0) Then
                                                    Continue For
                                                End If
                                            End If

                                            ' Girder pieces are stored with priority 2.
                                            Dim objGraphy As New OverObjClass
                                            objGraphy.obj = Line1
                                            objGraphy.upHeight = upHeight
                                            objGraphy.downHeight = downHeight
                                            objGraphy.id = ent.Id.IntegerValue
                                            objGraphy.priority = 2
                                            allGraphy.Add(objGraphy)
                                            wallGirderBoardLineParam.Add(objGraphy)
                                        Next
                                    Else
                                        ' When the host area does not overlap the girder area, no
                                        ' outline filtering is done, but the height probe and
                                        ' crossing test still apply to each piece.
                                        For Each Line1 As GraphicsBlock In overlayResult1
                                            If bottomFace IsNot Nothing AndAlso topFace IsNot Nothing Then
                                                Dim begPt As PointDouble
                                                Dim endPt As PointDouble
                                                Line1.GetBegEndPoint(begPt, endPt)

                                                Dim pointX As Double = (begPt.X + endPt.X) / 2 / 304.8
                                                Dim pointY As Double = (begPt.Y + endPt.Y) / 2 / 304.8
                                                Dim pointZ As Double = bottomFace.Evaluate(New UV(0.5, 0.5)).Z

                                                Dim xyzPoint1 As New XYZ(pointX, pointY, pointZ + 40)
                                                Dim xyzPoint2 As New XYZ(pointX, pointY, pointZ - 40)
                                                Dim checkLine As Line = CreateLine(xyzPoint1, xyzPoint2)

                                                Dim bottomIntersect As IntersectionResultArray = Nothing
                                                Dim topInstersect As IntersectionResultArray = Nothing
                                                bottomFace.Intersect(checkLine, bottomIntersect)
                                                topFace.Intersect(checkLine, topInstersect)
                                                If bottomIntersect IsNot Nothing AndAlso bottomIntersect.Size > 0 AndAlso _
                                                   topInstersect IsNot Nothing AndAlso topInstersect.Size > 0 Then
                                                    downHeight = bottomIntersect(0).XYZPoint.Z * 304.8
                                                    upHeight = topInstersect(0).XYZPoint.Z * 304.8
                                                End If

                                                If Not IsCross(hostUpheight, hostDownheight, upHeight, downHeight, 0) Then
                                                    Continue For
                                                End If
                                            End If

                                            Dim objGraphy As New OverObjClass
                                            objGraphy.obj = Line1
                                            objGraphy.upHeight = upHeight
                                            objGraphy.downHeight = downHeight
                                            objGraphy.id = ent.Id.IntegerValue
                                            objGraphy.priority = 2
                                            allGraphy.Add(objGraphy)
                                            wallGirderBoardLineParam.Add(objGraphy)
                                        Next
                                    End If


                                End If

                            End If

                        End If

                    End If

                End If
            Next
        End If

        ' Pass over precomputed girder records: heights, area outline, area value and id all come
        ' from the GirderInfo item, so no Revit geometry is queried for them here.
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each gdInfo As GirderInfo In colCrossRFQGirder
                Dim xsGirder As Double = 1.0
                If Math.Abs(xs - 1.0) <= 0.0001 OrElse Math.Abs(xsGirder - 1.0) >= 0.0001 Then
                    '梁面积小于条件则不输出
                    If gdInfo.leftSideArea <= mbGirderCondition Then
                        Continue For
                    End If

                    ' Records whose leftSideArea is not above mbGirderCondition were skipped just
                    ' before. The stored heights are used unchanged, with no per-piece probe.
                    Dim upHeight As Integer = gdInfo.upHeight
                    Dim downHeight As Integer = gdInfo.downHeight

                    If IsCross(upHeight, downHeight, hostUpheight, hostDownheight, 0) Then
                        Dim entLineGraphy As GraphicsBlock = gdInfo.areaObj
                        If entLineGraphy IsNot Nothing Then
                            Dim overlayResult1() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, lineGraphy, entLineGraphy, overlayResult1)
                            '获得所有重叠的线
                            If overlayResult1 IsNot Nothing Then
                                ' The outline filter mirrors the girder pass, with the record's
                                ' areaObj standing as the girder area. Kept pieces are stored with
                                ' priority 3 and the record's id.
                                If OverlayClass.IsOverGraphy1(hostLineGraphy, entLineGraphy) Then
                                    For Each Line1 As GraphicsBlock In overlayResult1
                                        If Not isCalcGirderEdgeOverlay Then
                                            If strAreaType = UserControlSetFloorH.KeyValue.到梁板底 Then
                                                Dim rostGraphy() As GraphicsBlock = Nothing
                                                GetOverGraphy(CadObj, hostLineGraphy, entLineGraphy, rostGraphy)

                                                '无论如何都计算，为了和梁的边缘重叠避免（及时不考虑与自身重叠，也不考虑与梁边缘重叠），不能排除梁与其它梁有重叠的情况
                                                If rostGraphy IsNot Nothing AndAlso rostGraphy.Count <> 0 Then
                                                    Dim bIsOver As Boolean = False
                                                    For Each line2 As GraphicsBlock In rostGraphy
                                                        If OverlayClass.IsOnObjPath(line2, Line1) Then
                                                            bIsOver = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If bIsOver AndAlso OverlayClass.IsOnObjPath(entLineGraphy, Line1) Then
                                                        Continue For
                                                    End If

                                                End If
                                            Else
                                                If OverlayClass.IsOnObjPath(entLineGraphy, Line1) Then
                                                    Continue For
                                                End If
                                            End If

                                        End If

                                        Dim objGraphy As New OverObjClass
                                        objGraphy.obj = Line1
                                        objGraphy.upHeight = upHeight
                                        objGraphy.downHeight = downHeight
                                        objGraphy.id = gdInfo.id
                                        objGraphy.priority = 3
                                        allGraphy.Add(objGraphy)
                                        wallGirderBoardLineParam.Add(objGraphy)
                                    Next
                                Else
                                    For Each Line1 As GraphicsBlock In overlayResult1
                                        Dim objGraphy As New OverObjClass
                                        objGraphy.obj = Line1
                                        objGraphy.upHeight = upHeight
                                        objGraphy.downHeight = downHeight
                                        objGraphy.id = gdInfo.id
                                        objGraphy.priority = 3
                                        allGraphy.Add(objGraphy)
                                        wallGirderBoardLineParam.Add(objGraphy)
                                    Next
                                End If


                            End If

                        End If

                    End If

                End If
            Next
        End If
        ' Stair landing pass: the typed loop variable converts each item of colCrossStairs to
        ' StairsLanding, so an item of another type makes the loop throw.
        If colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0 Then
            For Each ele As StairsLanding In colCrossStairs
                Dim stair As Stairs = ele.GetStairs()
                ' The bounding box is read from the parent Stairs element, in the view given by
                ' its OwnerViewId.
                Dim box As BoundingBoxXYZ = (stair).BoundingBox(m_doc.GetElement(stair.OwnerViewId))

                Dim topOffset As Double = ele.Parameter(CType(-1151501, BuiltInParameter)).AsDouble() * 304.8
                Dim botOffset As Double = ele.Parameter(CType(-1151507, BuiltInParameter)).AsDouble() * 304.8
                ' The band starts at the stairs' bounding-box bottom plus one landing parameter
                ' and goes down by a second parameter, both converted from feet to millimetres.
                ' Example: box bottom 3000, first value 1500 and second value 200 give upHeight
                ' 4500 and downHeight 4300.
                Dim upHeight As Double = box.Min.Z * 304.8 + topOffset
                Dim downHeight As Double = upHeight - botOffset
                If IsCross(upHeight, downHeight, hostUpheight, hostDownheight, 0) Then
                    '获得平台面积。
                    Dim stairlandingLineGraphy As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, ele)
                    If stairlandingLineGraphy IsNot Nothing Then
                        Dim overlayResult1() As GraphicsBlock = Nothing
                        ' The level line is overlapped with the landing's plan area. Both outcomes
                        ' of the host-overlap test then store every piece with priority 6 and the
                        ' landing's id, with no outline filtering.
                        GetOverObj1Graphy(CadObj, lineGraphy, stairlandingLineGraphy, overlayResult1)
                        If overlayResult1 IsNot Nothing Then
                            '重叠的本身
                            If OverlayClass.IsOverGraphy1(hostLineGraphy, stairlandingLineGraphy) Then
                                For Each line1 As GraphicsBlock In overlayResult1
                                    Dim objGraphy As New OverObjClass
                                    objGraphy.obj = line1
                                    objGraphy.upHeight = upHeight
                                    objGraphy.downHeight = downHeight
                                    objGraphy.id = ele.Id.IntegerValue
                                    objGraphy.priority = 6
                                    allGraphy.Add(objGraphy)
                                    wallGirderBoardLineParam.Add(objGraphy)
                                Next
                            Else
                                For Each line1 As GraphicsBlock In overlayResult1
                                    Dim objGraphy As New OverObjClass
                                    objGraphy.obj = line1
                                    objGraphy.upHeight = upHeight
                                    objGraphy.downHeight = downHeight
                                    objGraphy.id = ele.Id.IntegerValue
                                    objGraphy.priority = 6
                                    allGraphy.Add(objGraphy)
                                    wallGirderBoardLineParam.Add(objGraphy)
                                Next
                            End If

                        End If


                    End If
                End If
            Next
        End If
        '处理基础梁柱,梁柱和楼层线相交则和楼层线相交，如果本梁柱包括了查找构件，则不和构件相交。
        If colPoleParam IsNot Nothing AndAlso colPoleParam.Count > 0 Then
            ' Pole pass: each LevelAreaGraphy supplies its own band, area and element. Bands that
            ' do not cross the host band are skipped, and empty overlap results are ignored.
            For Each polePos As LevelAreaGraphy In colPoleParam
                Dim p2 As LevelAreaGraphy = polePos
                Dim polePosUpHeight As Integer = p2.upheight
                Dim polePosDownHeight As Integer = p2.downheight
                If IsCross(hostUpheight, hostDownheight, polePosUpHeight, polePosDownHeight, 0) Then
                    Dim overlayResult1() As GraphicsBlock = Nothing
                    GetOverObj1Graphy(CadObj, lineGraphy, p2.areaGraphy, overlayResult1)

                    If overlayResult1 IsNot Nothing AndAlso overlayResult1.Length <> 0 Then
                        If OverlayClass.IsOverGraphy1(hostLineGraphy, p2.areaGraphy) Then
                            ' When the host area overlaps the pole's area, a piece lying on the
                            ' pole's own outline is dropped only if the current element's id is
                            ' larger than the pole's. For example, current id 1200 with pole id
                            ' 1100 drops it, while current 1100 with pole 1200 keeps it.
                            For Each Line1 As GraphicsBlock In overlayResult1
                                '剔除掉完全在自己内部的线
                                If Me.curEle.Id.IntegerValue > p2.elem.Id.IntegerValue AndAlso OverlayClass.IsOnObjPath(p2.areaGraphy, Line1) Then
                                    Continue For
                                End If
                                Dim objGraphy As New OverObjClass
                                objGraphy.obj = Line1
                                objGraphy.upHeight = p2.upheight
                                objGraphy.downHeight = p2.downheight
                                objGraphy.id = p2.elem.Id.IntegerValue
                                objGraphy.priority = 5
                                allGraphy.Add(objGraphy)
                                wallGirderBoardLineParam.Add(objGraphy)
                            Next
                        Else
                            ' Without host overlap, every piece is stored with priority 5 and the
                            ' pole's own heights and id.
                            For Each Line1 As GraphicsBlock In overlayResult1
                                Dim objGraphy As New OverObjClass
                                objGraphy.obj = Line1
                                objGraphy.upHeight = p2.upheight
                                objGraphy.downHeight = p2.downheight
                                objGraphy.id = p2.elem.Id.IntegerValue
                                objGraphy.priority = 5
                                allGraphy.Add(objGraphy)
                                wallGirderBoardLineParam.Add(objGraphy)
                            Next
                        End If
                    End If

                End If
            Next
        End If
        '处理线条件
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            ' Line pass: each LevelLineGraphy yields at most one crossing part with the level line
            ' via GetCrossPartObj. Its band is not tested against the host band, and any part
            ' found is stored with priority 7.
            For Each pos As LevelLineGraphy In colLJYParam
                Dim posTmp As LevelLineGraphy = pos
                Dim crossObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(posTmp.lineGraphy, lineGraphy)
                If crossObj IsNot Nothing Then
                    Dim objGraphy As New OverObjClass
                    objGraphy.obj = crossObj
                    objGraphy.upHeight = pos.upheight
                    objGraphy.downHeight = pos.downheight
                    objGraphy.id = posTmp.elem.Id.IntegerValue
                    objGraphy.priority = 7
                    allGraphy.Add(objGraphy)
                    wallGirderBoardLineParam.Add(objGraphy)

                End If
            Next
        End If

        ' When the ByRef list is still empty, meaning no items were produced and the caller passed
        ' none, the method returns before the pole/wall items are appended.
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then
            Return allGraphy
        End If
        ' Items from poleWallGirderLineParam that are Nothing or have id 0 are skipped. The rest
        ' get priority 1 and are added to both lists without any height or overlap test.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            For Each objGraphy As OverObjClass In poleWallGirderLineParam
                If objGraphy Is Nothing OrElse objGraphy.id = 0 Then
                    Continue For
                End If
                objGraphy.priority = 1
                allGraphy.Add(objGraphy)
                wallGirderBoardLineParam.Add(objGraphy)

            Next
        End If
        ' The returned list holds only this call's items. The ByRef list also keeps whatever the
        ' caller passed in, plus the hole pieces.
        Return allGraphy

    End Function

End Class
