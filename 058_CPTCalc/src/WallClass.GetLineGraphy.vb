' Cuts a wall's plan line graphic into pieces wherever other building elements cross it. Each
' piece is tagged with the crossing element's vertical range, its element ID and a priority
' number. One function walks its candidate collections in a fixed order: colCrosswqm elements,
' floors, crossing walls, poles, then the colCrossLB mix of walls and girders. For each element it
' first tests with IsCross whether the element's height range overlaps the wall's, then clips
' lineGraphy against the element's plan outline through OverlayClass. The ID list
' wallpoleLineParam is shared with the caller and between the wall and pole passes, so a wall or
' pole that already produced pieces is not cut again. Pieces that fall inside floor holes are
' returned separately through colFloorHoleLevelGraphy.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports ComponentLib
Imports ComponentProper
Imports GraphicsMathLib
Imports ElevationLib
Imports RevitLib
Imports Func
Imports LockClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Returns a Collection of OverObjClass records, one per piece of lineGraphy cut by a crossing
    ''' element. Priorities are 3 for colCrosswqm and pole elements, 6 for walls, 7 for girders and
    ''' 11 for floors. xs is a factor compared with 1 to decide which floors take part.
    ''' wallpoleLineParam is created when Nothing and receives the IDs of crossing walls and poles
    ''' that produced pieces. colFloorHoleLevelGraphy is replaced by a new collection of floor-hole
    ''' pieces. The early return leaves both ByRef arguments exactly as the caller passed them.
    ''' </summary>
    Private Function GetLineGraphy(wall As Element, xs As Double, lineGraphy As GraphicsBlock, ByRef wallpoleLineParam As List(Of Integer), colCrosspole As Collection, colCrosswall As Collection, colCrosswqm As Collection, colCrossFloor As Collection, colCrossLB As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim resColInc As New Collection
        ' The early exit needs all five inputs to be empty or Nothing: floors and crossing walls
        ' here, then poles, colCrossLB and colCrosswqm on the next line. If any of them has items,
        ' the whole scan runs, and the result can still be an empty collection when nothing
        ' actually crosses.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrosswall Is Nothing OrElse colCrosswall.Count = 0) Then
            If (colCrosspole Is Nothing OrElse colCrosspole.Count = 0) AndAlso (colCrossLB Is Nothing OrElse colCrossLB.Count = 0) AndAlso (colCrosswqm Is Nothing OrElse colCrosswqm.Count = 0) Then Return resColInc
        End If
        ' Created here so the wall and pole passes can query and append IDs without null checks;
        ' the caller sees the new list through ByRef.
        If wallpoleLineParam Is Nothing Then wallpoleLineParam = New List(Of Integer)
        ' Reset before any floor is examined, so hole pieces from an earlier call never carry over
        ' into this one.
        colFloorHoleLevelGraphy = New Collection
        GetWallPlyByType(m_doc, wall)
        Dim minList As Double = 0
        Dim maxList As Double = 0
        ' minList and maxList receive this wall's absolute vertical range. Every IsCross test
        ' below rounds them with CInt, and the girder branch also uses minList to shift the girder
        ' range.
        GetWallAbsoluteUDHeight(wall.Document, wall, minList, maxList)
        ' The midline end points midlinePt0 and midlinePt01 drive the wall passes. They detect
        ' walls that share an end point with this one, and they decide how a crossing wall's
        ' outline is clipped.
        Dim midlineObj = GetWallMidlineObj(wall)
        Dim midlinePt0 As PointDouble
        Dim midlinePt01 As PointDouble
        midlineObj.GetBegEndPoint(midlinePt0, midlinePt01)
        ' graphy is this wall's plan outline; the overlap tests below compare it with each
        ' crossing element's outline to pick a recording branch.
        Dim graphy = BaseGraphy.GetWallGraphy(wall)
        ' listOutWallLineData is scanned only when the wall's component class equals the encoded
        ' value. The scan looks only at curves hosted by this wall, rebuilds each one in
        ' millimetres and stops at the first whose crossing length with lineGraphy is positive.
        If GetComponentClassName(wall, m_doc, EncodedStrings.GetString(4326)) = EncodedStrings.GetString(4478) Then
            For Each curve In listOutWallLineData
                If curve.HostElemId.IntegerValue = wall.Id.IntegerValue Then
                    Dim wallLineCrossGraphy As GraphicsBlock = Nothing

                    If TypeOf curve.Curve Is Line Then
                        Dim line = CType(curve.Curve, Line)
                        Dim linePtL(1) As PointDouble
                        ' Each end point is converted from Revit's internal units to millimetres
                        ' to match lineGraphy; only X and Y are kept because the crossing test is
                        ' done in plan.
                        linePtL(0).X = Unit.CovertToMilliMeters(line.GetEndPoint(0).X)
                        linePtL(0).Y = Unit.CovertToMilliMeters(line.GetEndPoint(0).Y)
                        linePtL(1).X = Unit.CovertToMilliMeters(line.GetEndPoint(1).X)
                        linePtL(1).Y = Unit.CovertToMilliMeters(line.GetEndPoint(1).Y)
                        wallLineCrossGraphy = LayerObjectClass.ConstructGraphy(linePtL(0), linePtL(1))
                    ElseIf TypeOf curve.Curve Is Arc Then
                        Dim arc = CType(curve.Curve, Arc)
                        Dim arcGra As New ArcBlock
                        Dim pt0 As New PointDouble, ra As Double, w0 As Double, w1 As Double
                        pt0.X = Unit.CovertToMilliMeters(arc.Center.X)
                        pt0.Y = Unit.CovertToMilliMeters(arc.Center.Y)
                        ra = Unit.CovertToMilliMeters(arc.Radius)
                        w0 = 0
                        w1 = 0
                        CalcTransform.TransAngle(arc, w0, w1)
                        wallLineCrossGraphy = LayerObjectClass.ConstructGraphy1(pt0, ra, w0, w1)
                    End If
                    ' GetCrossPartLen gives the overlapping length of the two graphics; any
                    ' positive value ends the scan, so later curves of the same wall are not
                    ' examined.
                    If LayerObjectClass.GetCrossPartLen(lineGraphy, wallLineCrossGraphy) > 0 Then
                        Exit For
                    End If
                End If
            Next
        End If
        ' Each colCrosswqm element whose height range overlaps the wall's is clipped by its area
        ' graphic. Pieces get priority 3, with minH as upHeight and maxH as downHeight. The
        ' element's ID is not added to wallpoleLineParam.
        If colCrosswqm IsNot Nothing AndAlso colCrosswqm.Count > 0 Then
            For Each curEle As Element In colCrosswqm
                Dim minH As Integer = 0, maxH As Integer = 0
                ' minH and maxH are Integers here, so only the wall's own bounds need CInt before
                ' the IsCross call.
                GetWallAbsoluteUDHeight(m_doc, curEle, minH, maxH)
                Dim xsInt As Double = 0
                If BaseGraphy.IsCross(minH, maxH, CInt(minList), CInt(maxList), xsInt) Then
                    Dim curEleGraphy As GraphicsBlock = Nothing
                    GetComponentAreaGraphy(m_doc, m_app, curEle, curEleGraphy)
                    If curEleGraphy IsNot Nothing Then
                        Dim crossList As GraphicsBlock() = Nothing
                        ' GetOverObj1Graphy fills crossList with the parts of lineGraphy that fall
                        ' on the element's area; a Nothing result means no overlap and nothing is
                        ' recorded.
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, curEleGraphy, crossList)
                        If crossList IsNot Nothing Then
                            Dim resCur As OverObjClass
                            For Each item In crossList
                                resCur = New OverObjClass
                                resCur.obj = item
                                resCur.upHeight = minH
                                resCur.downHeight = maxH
                                resCur.id = curEle.Id.IntegerValue
                                resCur.priority = 3
                                resColInc.Add(resCur)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' One GriderClass instance serves every floor for the hole lookup further down.
        Dim holeClass As New GriderClass
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each curEle As Element In colCrossFloor
                ' Family-instance floors keep a factor of 1; every other floor gets its factor
                ' from BoardClass.GetBoardXS.
                Dim curEleXs As Double = 1
                If TypeOf curEle IsNot FamilyInstance Then
                    curEleXs = BoardClass.GetBoardXS(curEle.Document, m_app, curEle, False)
                End If
                ' When the wall's own factor xs is not 1, floors whose factor is 1 are left out.
                ' For example, xs = 0.5 with a floor factor of 1 skips that floor, while xs = 1
                ' keeps every floor. The 0.0001 tolerance absorbs rounding in the Double values.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(curEleXs - 1) < 0.0001 Then Continue For
                Dim minHeight As Integer = 0
                Dim maxHeight As Integer = 0
                ' Floors with factor 1 take their range from GetBoardAbsoluteUDHeight; the others
                ' derive it from their bounding box and thickness.
                If Math.Abs(curEleXs - 1) < 0.0001 Then
                    GetBoardAbsoluteUDHeight(m_doc, curEle, minHeight, maxHeight)
                Else
                    Dim curFloorPly = GetBoardPlyByType(m_doc, curEle)
                    ' The bounding box is requested for the floor's owner view. Its Z values are
                    ' in feet, and 304.8 converts them to millimetres.
                    Dim bbox = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
                    Dim maxz As Double = bbox.Max.Z * 304.8, minz As Double = bbox.Min.Z * 304.8
                    ' With zero thickness, the box top and bottom are used directly. Otherwise the
                    ' range is the thickness centred on the box middle. For example, maxz 3000,
                    ' minz 2800 and ply 120 give minHeight (5800 + 120) / 2 = 2960 and maxHeight
                    ' (5800 - 120) / 2 = 2840. Both results are rounded into Integers. In both
                    ' cases minHeight holds the upper value, and it becomes upHeight in the
                    ' records below.
                    If curFloorPly = 0 Then
                        minHeight = maxz
                        maxHeight = minz
                    Else
                        minHeight = (maxz + minz + curFloorPly) / 2
                        maxHeight = (maxz + minz - curFloorPly) / 2
                    End If
                End If
                ' The wall range is passed first and the floor range second here, and the last
                ' argument is the literal 0 rather than an output variable.
                If BaseGraphy.IsCross(CInt(minList), CInt(maxList), minHeight, maxHeight, 0) Then
                    ' A floor is clipped by its bottom area outline; each piece of lineGraphy
                    ' inside that outline becomes a priority-11 record.
                    Dim curFloorGraphy = BaseGraphy.GetBoardBottomAreaObj(curEle)
                    If curFloorGraphy IsNot Nothing Then
                        Dim intersArray As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, curFloorGraphy, intersArray)
                        If intersArray IsNot Nothing Then
                            If OverlayClass.IsOverGraphy1(graphy, curFloorGraphy) Then
                                For Each item In intersArray
                                    Dim res As New OverObjClass
                                    res.obj = item
                                    res.upHeight = minHeight
                                    res.downHeight = maxHeight
                                    res.id = curEle.Id.IntegerValue
                                    res.priority = 11
                                    resColInc.Add(res)
                                Next
                            Else
                                For Each item In intersArray
                                    Dim res As New OverObjClass
                                    res.obj = item
                                    res.upHeight = minHeight
                                    res.downHeight = maxHeight
                                    res.id = curEle.Id.IntegerValue
                                    res.priority = 11
                                    resColInc.Add(res)
                                Next
                            End If
                            ' Holes are examined only for floors that already cut the line. For
                            ' each hole, intersArray is overwritten with the line parts inside
                            ' that hole. A hole is skipped when there are no such parts or when
                            ' its outline does not overlap lineGraphy.
                            Dim colHole = holeClass.GetHoleObj(m_doc, m_app, curEle)
                            If colHole IsNot Nothing AndAlso colHole.Count > 0 Then
                                For Each itemHole As GraphicsBlock In colHole
                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, itemHole, intersArray)
                                    If intersArray Is Nothing OrElse Not OverlayClass.IsOverGraphy1(itemHole, lineGraphy) Then Continue For
                                    For Each itemTem In intersArray
                                        ' Pieces lying along the hole's boundary are dropped. The
                                        ' rest go into colFloorHoleLevelGraphy, not into the
                                        ' result, carrying the floor's range, ID and priority 11.
                                        If Not GraphyMath.IsLineOnAreaGraphyPath(itemTem, itemHole) Then
                                            Dim res As New OverObjClass
                                            res.obj = itemTem
                                            res.upHeight = minHeight
                                            res.downHeight = maxHeight
                                            res.id = curEle.Id.IntegerValue
                                            res.priority = 11
                                            colFloorHoleLevelGraphy.Add(res)
                                        End If
                                    Next
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Crossing walls are cut with priority 6. A wall's ID is appended to wallpoleLineParam
        ' once per recorded piece, so an ID can appear several times; the list is only queried
        ' with Contains.
        If colCrosswall IsNot Nothing AndAlso colCrosswall.Count > 0 Then
            For Each curEle As Element In colCrosswall
                ' A wall already listed, by the caller or by an earlier element of this pass, is
                ' skipped so the same junction is not cut twice.
                If wallpoleLineParam.Contains(curEle.Id.IntegerValue) Then Continue For
                Dim othMinHeight As Double = 0
                Dim othMaxHeight As Double = 0
                GetWallAbsoluteUDHeight(m_doc, curEle, othMinHeight, othMaxHeight)
                Dim xsInt As Double = 0
                ' The heights are Doubles here, and only the wall's own bounds are rounded with
                ' CInt before IsCross.
                If BaseGraphy.IsCross(CInt(minList), CInt(maxList), CDbl(othMinHeight), CDbl(othMaxHeight), xsInt) Then
                    Dim othLineGraphy = BaseGraphy.GetWallMidlineObj(curEle)
                    If othLineGraphy IsNot Nothing Then
                        Dim pt1 As New PointDouble, pt2 As New PointDouble
                        othLineGraphy.GetBegEndPoint(pt1, pt2)
                        Dim othOuterGraphy = BaseGraphy.GetWallGraphy(curEle)

                        ' A crossing wall is ignored when it has no outline or when its midline
                        ' shares an end point with this wall's midline, so walls meeting end to
                        ' end produce no cut.
                        If othOuterGraphy IsNot Nothing AndAlso Not IsSamePoint(midlinePt0, pt1) AndAlso Not IsSamePoint(midlinePt0, pt2) AndAlso Not IsSamePoint(midlinePt01, pt1) AndAlso Not IsSamePoint(midlinePt01, pt2) Then
                            Dim interArray As GraphicsBlock() = Nothing
                            ' For non-parallel walls, the branch depends on two tests of this
                            ' wall's midline end points against the other wall's outline. One is
                            ' IsVisible on either end point. The other is whether either end point
                            ' lies on the outline path (IsOnObjPath).
                            If Not LayerObjectClass.IsParallelObj(midlineObj, othLineGraphy) Then
                                If LayerObjectClass.IsVisible(othOuterGraphy, midlinePt0) OrElse LayerObjectClass.IsVisible(othOuterGraphy, midlinePt01) Then
                                    ' When neither end point is on the other outline's path, the
                                    ' clipped pieces fall through to the common recording block
                                    ' after the branch, which records all of them.
                                    If Not OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) AndAlso Not OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                    ElseIf OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) OrElse OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                        ' An end point lies on the other outline here. If the
                                        ' midline overlaps that area and IsBigger(wall, curEle,
                                        ' False) holds, the pieces go to the common block.
                                        ' Otherwise they are recorded here only when lineGraphy is
                                        ' not on the other outline's path, and Continue For then
                                        ' bypasses the common block.
                                        If OverlayClass.IsLineOverAreaGraphy(midlineObj, othOuterGraphy) Then
                                            If IsBigger(wall, curEle, False) Then
                                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                            Else
                                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                                If interArray Is Nothing Then Continue For
                                                For Each item As GraphicsBlock In interArray
                                                    ' The test does not depend on item, so either every
                                                    ' piece of interArray is recorded or none is.
                                                    If Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                        Dim curination As New OverObjClass
                                                        curination.obj = item
                                                        curination.upHeight = CInt(othMinHeight)
                                                        curination.downHeight = CInt(othMaxHeight)
                                                        curination.id = curEle.Id.IntegerValue
                                                        curination.priority = 6
                                                        resColInc.Add(curination)
                                                        If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                                    End If
                                                Next
                                                Continue For
                                            End If
                                        Else
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                        End If
                                    Else
                                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                        If interArray Is Nothing Then Continue For
                                        For Each item As GraphicsBlock In interArray
                                            If Not OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) OrElse Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                Dim curination As New OverObjClass
                                                curination.obj = item
                                                curination.upHeight = CInt(othMinHeight)
                                                curination.downHeight = CInt(othMaxHeight)
                                                curination.id = curEle.Id.IntegerValue
                                                curination.priority = 6
                                                resColInc.Add(curination)
                                                If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                            End If
                                        Next
                                        Continue For
                                    End If
                                ElseIf OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) OrElse OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                    If OverlayClass.IsLineOverAreaGraphy(midlineObj, othOuterGraphy) Then
                                        If IsBigger(wall, curEle, False) Then
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                        Else
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                            If interArray Is Nothing Then Continue For
                                            For Each item In interArray
                                                If Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                    Dim curination As New OverObjClass
                                                    curination.obj = item
                                                    curination.upHeight = CInt(othMinHeight)
                                                    curination.downHeight = CInt(othMaxHeight)
                                                    curination.id = curEle.Id.IntegerValue
                                                    curination.priority = 6
                                                    resColInc.Add(curination)
                                                    If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                                End If
                                            Next
                                            Continue For
                                        End If
                                    Else
                                        ' When the midline does not overlap the other area, all
                                        ' clipped pieces go to the common block.
                                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                    End If
                                Else
                                    ' AndAlso binds tighter than OrElse, so both walls must carry
                                    ' the encoded property value for a skip. Then the wall is
                                    ' skipped if either end point of the other midline passes
                                    ' IsVisible against this outline, or if this wall's ID is the
                                    ' larger one. For two such walls with IDs 100 and 200,
                                    ' processing wall 200 skips wall 100, while processing wall
                                    ' 100 can still record wall 200.
                                    If (LayerObjectClass.IsVisible(graphy, pt1) OrElse LayerObjectClass.IsVisible(graphy, pt2)) AndAlso (GetPropertyValue(wall, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520) AndAlso GetPropertyValue(curEle, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520)) OrElse wall.Id.IntegerValue > curEle.Id.IntegerValue AndAlso GetPropertyValue(wall, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520) AndAlso GetPropertyValue(curEle, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520) Then Continue For
                                    ' Otherwise, pieces are recorded when the two outlines do not
                                    ' overlap or when lineGraphy is not on the other outline's
                                    ' path. The common block is bypassed.
                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                    If interArray Is Nothing Then Continue For
                                    For Each item As GraphicsBlock In interArray
                                        If Not OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) OrElse Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                            Dim curination As New OverObjClass
                                            curination.obj = item
                                            curination.upHeight = CInt(othMinHeight)
                                            curination.downHeight = CInt(othMaxHeight)
                                            curination.id = curEle.Id.IntegerValue
                                            curination.priority = 6
                                            resColInc.Add(curination)
                                            If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                        End If
                                    Next
                                    Continue For
                                End If
                            ElseIf OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) Then
                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                                ' With no pieces, the jump to line3 ends this element's iteration,
                                ' the same as Continue For would.
                                If interArray Is Nothing Then GoTo line3
                                For Each item In interArray
                                    If OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                        If curEle.Id < wall.Id Then
                                            Dim curination As New OverObjClass
                                            curination.obj = item
                                            curination.upHeight = CInt(othMinHeight)
                                            curination.downHeight = CInt(othMaxHeight)
                                            curination.id = CInt(curEle.Id.IntegerValue)
                                            curination.priority = 6
                                            resColInc.Add(curination)
                                            If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                        End If
                                    Else
                                        Dim curination As New OverObjClass
                                        curination.obj = item
                                        curination.upHeight = CInt(othMinHeight)
                                        curination.downHeight = CInt(othMaxHeight)
                                        curination.id = CInt(curEle.Id.IntegerValue)
                                        curination.priority = 6
                                        resColInc.Add(curination)
                                        If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                    End If
                                Next
                                Continue For
                            ElseIf GetPropertyValue(wall, EncodedStrings.GetString(4326), m_doc) = GetPropertyValue(curEle, EncodedStrings.GetString(4326), m_doc) Then
                                If GetPropertyValue(wall, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520) AndAlso GetPropertyValue(curEle, EncodedStrings.GetString(4326), m_doc) = EncodedStrings.GetString(4520) Then Continue For
                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, interArray)
                            Else
                                ' Parallel walls with different property values use
                                ' GetNotOverObj1Line, which fills interArray through the same
                                ' output argument.
                                OverlayClass.GetNotOverObj1Line(CadObj, lineGraphy, othOuterGraphy, interArray)
                            End If
                            ' Common recording block, reached by every branch that did not
                            ' Continue. Each piece gets the other wall's range rounded with CInt
                            ' and priority 6, and the wall's ID is added to wallpoleLineParam.
                            If interArray IsNot Nothing Then
                                For Each item In interArray
                                    Dim res As New OverObjClass
                                    res.obj = item
                                    res.upHeight = CInt(othMinHeight)
                                    res.downHeight = CInt(othMaxHeight)
                                    res.id = curEle.Id.IntegerValue
                                    res.priority = 6
                                    resColInc.Add(res)
                                    If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
line3:
                End If
            Next
        End If
        ' Poles are cut by their area graphic with priority 3. Poles already in wallpoleLineParam
        ' are skipped. A pole that produced pieces is added to the list, so it is skipped if it
        ' appears again in colCrosspole.
        If colCrosspole IsNot Nothing AndAlso colCrosspole.Count > 0 Then
            For Each curEle As Element In colCrosspole
                If colCrosspole IsNot Nothing AndAlso wallpoleLineParam.Contains(curEle.Id.IntegerValue) Then Continue For
                Dim colMinHeight As Integer = 0
                Dim colMaxHeight As Integer = 0
                GetPoleAbsoluteUDHeight(m_doc, curEle, colMinHeight, colMaxHeight)
                Dim xsInt As Double = 0
                ' The pole range is passed first and the wall range second, as in the colCrosswqm
                ' pass.
                If IsCross(colMinHeight, colMaxHeight, CInt(minList), CInt(maxList), xsInt) Then
                    Dim colGraphy As GraphicsBlock = Nothing
                    GetComponentAreaGraphy(m_doc, m_app, curEle, colGraphy)
                    If colGraphy IsNot Nothing Then
                        Dim crossList As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, colGraphy, crossList)
                        If crossList IsNot Nothing Then
                            Dim resCur As OverObjClass
                            For Each item In crossList
                                resCur = New OverObjClass
                                resCur.obj = item
                                resCur.upHeight = colMinHeight
                                resCur.downHeight = colMaxHeight
                                resCur.id = curEle.Id.IntegerValue
                                resCur.priority = 3
                                resColInc.Add(resCur)
                                If curEle IsNot Nothing Then wallpoleLineParam.Add(curEle.Id.IntegerValue)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' colCrossLB mixes walls and other elements. Its walls follow the same clipping rules as
        ' the crossing-wall pass but never read or extend wallpoleLineParam. Every non-wall
        ' element is handled as a girder.
        If colCrossLB IsNot Nothing AndAlso colCrossLB.Count > 0 Then
            For Each curEle As Element In colCrossLB
                If TypeOf curEle Is Wall Then
                    Dim othMinHeight As Double = 0
                    Dim othMaxHeight As Double = 0
                    GetWallAbsoluteUDHeight(m_doc, curEle, othMinHeight, othMaxHeight)
                    Dim xsInt As Double = 0
                    If IsCross(CInt(minList), CInt(maxList), CDbl(othMinHeight), CDbl(othMaxHeight), xsInt) Then
                        Dim othLineGraphy = BaseGraphy.GetWallMidlineObj(curEle)
                        If othLineGraphy IsNot Nothing Then
                            Dim pt1 As New PointDouble, pt2 As New PointDouble
                            othLineGraphy.GetBegEndPoint(pt1, pt2)
                            Dim othOuterGraphy = BaseGraphy.GetWallGraphy(curEle)
                            If othOuterGraphy IsNot Nothing AndAlso Not IsSamePoint(midlinePt0, pt1) AndAlso Not IsSamePoint(midlinePt0, pt2) AndAlso Not IsSamePoint(midlinePt01, pt1) AndAlso Not IsSamePoint(midlinePt01, pt2) Then
                                Dim inter As GraphicsBlock() = Nothing
                                ' The branches below mirror the crossing-wall pass. Pieces either
                                ' fall through to the recording block at the end, or are filtered
                                ' and recorded inside a branch followed by Continue For.
                                If Not LayerObjectClass.IsParallelObj(midlineObj, othLineGraphy) Then
                                    If LayerObjectClass.IsVisible(othOuterGraphy, midlinePt0) OrElse LayerObjectClass.IsVisible(othOuterGraphy, midlinePt01) Then
                                        If Not OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) AndAlso Not OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                        ElseIf OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) OrElse OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                            If OverlayClass.IsLineOverAreaGraphy(midlineObj, othOuterGraphy) Then
                                                If IsBigger(wall, curEle, False) Then
                                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                                Else
                                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                                    If inter Is Nothing Then Continue For
                                                    For Each item As GraphicsBlock In inter
                                                        If Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                            Dim curination As New OverObjClass
                                                            curination.obj = item
                                                            curination.upHeight = CInt(othMinHeight)
                                                            curination.downHeight = CInt(othMaxHeight)
                                                            curination.id = curEle.Id.IntegerValue
                                                            curination.priority = 6
                                                            resColInc.Add(curination)
                                                        End If
                                                    Next
                                                    Continue For
                                                End If
                                            Else
                                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                            End If
                                        Else
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                            If inter Is Nothing Then Continue For
                                            For Each item As GraphicsBlock In inter
                                                If Not OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) OrElse Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                    Dim curination As New OverObjClass
                                                    curination.obj = item
                                                    curination.upHeight = CInt(othMinHeight)
                                                    curination.downHeight = CInt(othMaxHeight)
                                                    curination.id = curEle.Id.IntegerValue
                                                    curination.priority = 6
                                                    resColInc.Add(curination)
                                                End If
                                            Next
                                            Continue For
                                        End If
                                    ElseIf OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt0) OrElse OverlayClass.IsOnObjPath(othOuterGraphy, midlinePt01) Then
                                        If OverlayClass.IsLineOverAreaGraphy(midlineObj, othOuterGraphy) Then
                                            If IsBigger(wall, curEle, False) Then
                                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                            Else
                                                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                                If inter Is Nothing Then Continue For
                                                For Each item In inter
                                                    If Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                        Dim curination As New OverObjClass
                                                        curination.obj = item
                                                        curination.upHeight = CInt(othMinHeight)
                                                        curination.downHeight = CInt(othMaxHeight)
                                                        curination.id = curEle.Id.IntegerValue
                                                        curination.priority = 6
                                                        resColInc.Add(curination)
                                                    End If
                                                Next
                                                Continue For
                                            End If
                                        Else
                                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                        End If
                                    Else
                                        OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                        If inter Is Nothing Then Continue For
                                        For Each item As GraphicsBlock In inter
                                            If Not OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) OrElse Not OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                                Dim curination As New OverObjClass
                                                curination.obj = item
                                                curination.upHeight = CInt(othMinHeight)
                                                curination.downHeight = CInt(othMaxHeight)
                                                curination.id = curEle.Id.IntegerValue
                                                curination.priority = 6
                                                resColInc.Add(curination)
                                            End If
                                        Next
                                        Continue For
                                    End If
                                ElseIf OverlayClass.IsOverGraphy1(graphy, othOuterGraphy) Then
                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                    ' With no pieces, Continue For moves straight to the next
                                    ' element.
                                    If inter Is Nothing Then Continue For
                                    For Each item In inter
                                        If OverlayClass.IsOnObjPath(othOuterGraphy, lineGraphy) Then
                                            ' Pieces that lie on the other outline's path are
                                            ' recorded only when the other wall's ID is smaller,
                                            ' as in the crossing-wall pass.
                                            If curEle.Id < wall.Id Then
                                                Dim curination As New OverObjClass
                                                curination.obj = item
                                                curination.upHeight = CInt(othMinHeight)
                                                curination.downHeight = CInt(othMaxHeight)
                                                curination.id = CInt(curEle.Id.IntegerValue)
                                                curination.priority = 6
                                                resColInc.Add(curination)
                                            End If
                                        Else
                                            Dim curination As New OverObjClass
                                            curination.obj = item
                                            curination.upHeight = CInt(othMinHeight)
                                            curination.downHeight = CInt(othMaxHeight)
                                            curination.id = CInt(curEle.Id.IntegerValue)
                                            curination.priority = 6
                                            resColInc.Add(curination)
                                        End If
                                    Next
                                    Continue For
                                Else
                                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, othOuterGraphy, inter)
                                End If

                                ' Records every piece left by the branches that did not Continue,
                                ' with priority 6 and no change to wallpoleLineParam.
                                If inter IsNot Nothing Then
                                    For Each item In inter
                                        Dim resCur As New OverObjClass
                                        resCur.obj = item
                                        resCur.upHeight = CInt(othMinHeight)
                                        resCur.downHeight = CInt(othMaxHeight)
                                        resCur.id = curEle.Id.IntegerValue
                                        resCur.priority = 6
                                        resColInc.Add(resCur)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim girder As Element = CType(curEle, Element)
                    Dim d1 As Integer = 0
                    Dim d2 As Integer = 0
                    ' Elements without a girder line are skipped before any height is computed.
                    Dim openingGraphy = GriderClass.GetGirderLine(girder)
                    If openingGraphy Is Nothing Then Continue For
                    ' With a girder factor of 1, the absolute range comes from
                    ' GetQFAbsoluteUDHeight. Its outputs are passed as d2 then d1.
                    If Math.Abs(GriderClass.GetGirderXS(openingGraphy, CType(curEle, Element)) - 1) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, girder, d2, d1)
                    Else
                        ' Otherwise, the range is the girder height centred on the bounding-box
                        ' middle, then shifted so d1 equals minList. For example, a box of 3300
                        ' and 2700 gives sum 3000, and a height of 600 gives d1 3300 and d2 2700.
                        ' With minList 3600, sub_ is 300, so d1 becomes 3600 and d2 becomes 3000.
                        ' The shift keeps d1 - d2 equal to the height. Halves such as 300.5 are
                        ' rounded when stored in the Integer variables.
                        Dim bbox = girder.BoundingBox(m_doc.GetElement(girder.OwnerViewId))
                        Dim max As Double = bbox.Max.Z * 304.8, min As Double = bbox.Min.Z * 304.8
                        Dim sum As Double = (max + min) / 2
                        Dim height As Integer = 0
                        GetGriderHeight(m_doc, girder, height, 0, m_app)
                        d1 = sum + height / 2
                        d2 = sum - height / 2
                        Dim sub_ As Double = minList - d1
                        d1 = d1 + sub_
                        d2 = d2 + sub_
                    End If
                    Dim cross As Integer = 0
                    ' The girder range is tested against the wall range with cross as an output
                    ' argument; a passing girder is clipped by its constructed area outline.
                    If BaseGraphy.IsCross(CInt(minList), CInt(maxList), d1, d2, cross) Then
                        Dim girderMinHeight As Integer = 0
                        Dim girderMaxHeight As Integer = 0
                        GetGriderHeight(m_doc, girder, girderMaxHeight, girderMinHeight, m_app)
                        Dim girderGraphy = BaseGraphy.ConstructGirderAreaObj(girder)
                        ' Every girder piece recorded below uses this priority of 7.
                        Dim priority As Double = 7
                        ' A girder is clipped only when IsOverGraphy finds its area overlapping
                        ' this wall's outline. Its pieces carry d1 as upHeight and d2 as
                        ' downHeight.
                        If girderGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy(graphy, girderGraphy) Then
                            Dim crossList As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderGraphy, crossList)
                            If crossList IsNot Nothing Then
                                If OverlayClass.IsOverGraphy1(graphy, girderGraphy) Then
                                    For Each item In crossList
                                        If priority = 8 AndAlso GraphyMath.IsLineOnAreaGraphyPath(item, girderGraphy) Then Continue For
                                        Dim resCur As New OverObjClass
                                        resCur.obj = item
                                        resCur.upHeight = d1
                                        resCur.downHeight = d2
                                        resCur.id = CType(curEle, Element).Id.IntegerValue
                                        resCur.priority = priority
                                        resColInc.Add(resCur)
                                    Next
                                Else
                                    For Each item In crossList
                                        Dim resCur As New OverObjClass
                                        resCur.obj = item
                                        resCur.upHeight = d1
                                        resCur.downHeight = d2
                                        resCur.id = CType(curEle, Element).Id.IntegerValue
                                        resCur.priority = priority
                                        resColInc.Add(resCur)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The result is returned by assigning to the function name; it is an empty collection when
        ' no element produced a piece.
        GetLineGraphy = resColInc
    End Function

End Class
