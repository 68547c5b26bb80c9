' Works out how far girders reach past a wall's surface line (Obj/curObj) and turns that into
' strip areas, lengths and formula text for the crossing members of a Revit wall. Every routine
' filters crossing elements the same way. Their absolute up/down height ranges must overlap, and
' their plan lines must be parallel. A perpendicular offset against half a girder height or half a
' wall thickness then decides how deep the protrusion is. The matched line is shifted onto the
' other element's line and clipped to the span they share, and pole overlaps on that span are
' deducted. Processed girder ids are recorded in check collections keyed by their id string, so
' each is added once.
Imports Autodesk.Revit.DB
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Sums, over the crossing girders, the strip area by which each girder reaches past the wall
    ''' line Obj: shared span minus pole overlaps, times half the girder height minus the offset.
    ''' Girder heights are tested against the lineDecoUpheight/lineDecoDownheight range, not the
    ''' wall's own heights. A Nothing Obj or an arc gives 0, and the incoming len value is ignored
    ''' because it is reset for each girder.
    ''' </summary>
    Private Function GetGirderArea(ByVal colCrossGirder As Collection, ByVal Obj As CadLib.GraphicsBlock, ByVal wallElem As Element, ByVal len As Double, ByVal poleAreaGraphys() As CadLib.GraphicsBlock, ByRef formula As String, ByRef griderAreaWithoutPole As Double, ByRef girderOutFormulaWithoutPole As String) As Double
        GetGirderArea = 0
        If Obj Is Nothing = True Then
            Exit Function
        End If

        If TypeOf Obj Is CadLib.ArcBlock Then
            ' No more treatment on arc
            GetGirderArea = 0
            Exit Function
        End If

        Dim temp01 As Double = 0.0
        ' Copied once so every girder is tested against the same height range.
        Dim intLineDecoUpheight As Integer = lineDecoUpheight
        Dim intLineDecoDownheight As Integer = lineDecoDownheight

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each curCrossGirder As Element In colCrossGirder
                ' Query single Element Updown Height
                Dim girderUp As Integer = 0
                Dim girderDown As Integer = 0
                ' Outputs are given in down-then-up order here, while IsCross below takes
                ' up-then-down, so the arguments are swapped on purpose.
                Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curCrossGirder, girderDown, girderUp)

                If IsCross(intLineDecoUpheight, intLineDecoDownheight, girderUp, girderDown, 0) = True Then
                    Dim beamBlock As CadLib.GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curCrossGirder)
                    ' Only polyline girder lines are used; any other shape is skipped.
                    If beamBlock IsNot Nothing AndAlso TypeOf beamBlock Is CadLib.PolyLineBlock Then
                        Dim firstPoint As CadLib.PointDouble
                        Dim endPoint As CadLib.PointDouble
                        Dim beamFirstPoint As CadLib.PointDouble
                        Dim beamEndPoint As CadLib.PointDouble
                        Obj.GetBegEndPoint(firstPoint, endPoint)
                        beamBlock.GetBegEndPoint(beamFirstPoint, beamEndPoint)

                        If IsParallel(firstPoint, endPoint, beamFirstPoint, beamEndPoint) = True Then
                            ' Perpendicular distance from the girder centre line to Obj's start
                            ' point; because the lines are parallel, this is the offset along the
                            ' whole wall line.
                            Dim wallDistance As Double = GetPtToLine(beamFirstPoint, beamEndPoint, firstPoint)     ' Distance between wall
                            ' Get mortar girdeBWLineoot thickness and height
                            Dim mortarGirderHeight As Integer = 0
                            Dim mortarGirderWidth As Integer = 0
                            ' The fourth argument comes back as the girder height, and only half
                            ' of it is used: the part on one side of the centre line.
                            GetGriderHeight(PubModule.m_doc, curCrossGirder, mortarGirderWidth, mortarGirderHeight, PubModule.m_app)

                            ' Protrusion depth is half the height minus the offset. Height 400
                            ' with offset 120 gives 80, while an offset of 200 or more gives
                            ' nothing and the girder is skipped.
                            If mortarGirderHeight / 2 - wallDistance > 0 Then
                                ' Obj is moved by the offset, rounded to a whole number, toward
                                ' the girder's start point so it lands on the girder line, then
                                ' clipped to the girder to get their shared span.
                                Dim crossWallObj As CadLib.GraphicsBlock = GetCrossPartObj(GetMoveObj(Obj, CInt(wallDistance), beamFirstPoint), beamBlock)
                                If crossWallObj IsNot Nothing Then
                                    ' len is reset for each girder and then accumulates overlaps
                                    ' with every pole area, so only this girder's span is
                                    ' deducted.
                                    len = 0
                                    If poleAreaGraphys IsNot Nothing Then
                                        For Each poleAreaGraphy As CadLib.GraphicsBlock In poleAreaGraphys
                                            Dim outArea() As CadLib.GraphicsBlock = Nothing
                                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossWallObj, poleAreaGraphy, outArea)
                                            If outArea IsNot Nothing Then
                                                For Each crossWallOverObj As CadLib.GraphicsBlock In outArea
                                                    len = len + crossWallOverObj.CalcLen
                                                Next
                                            End If
                                        Next
                                    End If

                                    ' Example: a shared span of 3000 with 500 inside poles and
                                    ' depth 80 adds (3000 - 500) * 80 = 200000.
                                    temp01 = temp01 + (crossWallObj.CalcLen - len) * (mortarGirderHeight / 2 - wallDistance)
                                    ' Both factors are divided by 1000 before formatting, so the
                                    ' text carries 2.5 and 0.08 for the example above while the
                                    ' area stays in drawing units.
                                    formula = formula + CTDbl((crossWallObj.CalcLen - len) / 1000) + "" + CTDbl((mortarGirderHeight / 2 - wallDistance) / 1000) + ""
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Return temp01
    End Function

    ''' <summary>
    ''' Same strip-area sum, but girders are matched against the wall element's own absolute
    ''' heights, and pole deductions come from GirderKJPoleLen. A second total without pole
    ''' deduction is built alongside, and each contributing girder id is added once to
    ''' QM3DCheckIdClass.colgirder. If Obj is Nothing the without-pole outputs keep the caller's
    ''' values; for an arc they are reset before 0 is returned.
    ''' </summary>
    Private Function GetGirderArea(ByVal colCrossGirder As Collection, ByVal colCrossPole As Collection, ByVal Obj As CadLib.GraphicsBlock, ByVal wallElem As Element, ByRef formula As String, ByRef girderAreaWithoutPole As Double, ByRef girderOutFormulaWithoutPole As String, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        GetGirderArea = 0
        If Obj Is Nothing = True Then
            Exit Function
        End If

        girderAreaWithoutPole = 0
        girderOutFormulaWithoutPole = ""
        If TypeOf Obj Is CadLib.ArcBlock Then
            ' No more treatment on arc
            GetGirderArea = 0
            Exit Function
        End If

        Dim temp01 As Double = 0.0
        ' With no girders this returns 0, with the without-pole outputs already reset.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0

        Dim bytUpHeight As Integer = 0
        Dim bytDownHeight As Integer = 0
        ' The wall's heights are read once, in up-then-down order, and reused for every girder.
        Call GetWallAbsoluteUDHeight(PubModule.m_doc, wallElem, bytUpHeight, bytDownHeight)

        For Each curCrossGirder As Element In colCrossGirder
            ' Query single Element Updown Height
            Dim girderUp As Integer = 0
            Dim girderDown As Integer = 0
            Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curCrossGirder, girderDown, girderUp)

            If IsCross(bytUpHeight, bytDownHeight, girderUp, girderDown, 0) = False Then
                Continue For
            End If
            Dim beamBlock As CadLib.GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curCrossGirder)
            If beamBlock IsNot Nothing Then
                If TypeOf beamBlock Is CadLib.PolyLineBlock Then
                    Dim firstPoint As CadLib.PointDouble
                    Dim endPoint As CadLib.PointDouble
                    Dim beamFirstPoint As CadLib.PointDouble
                    Dim beamEndPoint As CadLib.PointDouble
                    Obj.GetBegEndPoint(firstPoint, endPoint)
                    beamBlock.GetBegEndPoint(beamFirstPoint, beamEndPoint)
                    If IsParallel(firstPoint, endPoint, beamFirstPoint, beamEndPoint) = True Then
                        '
                    Else
                        Continue For
                    End If

                    ' Offset from the girder line to Obj's start point, measured as in the other
                    ' overload.
                    Dim wallDistance As Double = GetPtToLine(beamFirstPoint, beamEndPoint, firstPoint)     ' Distance between wall
                    ' Get mortar girdeBWLineoot thickness and height
                    Dim mortarGirderWidth As Integer = 0
                    Dim mortarGirderHeight As Integer = 0
                    GetGriderHeight(PubModule.m_doc, curCrossGirder, mortarGirderWidth, mortarGirderHeight, PubModule.m_app)

                    If mortarGirderHeight / 2 - wallDistance > 0 Then
                        Dim crossWallObj As CadLib.GraphicsBlock = GetCrossPartObj(GetMoveObj(Obj, CInt(wallDistance), beamFirstPoint), beamBlock)
                        If (crossWallObj Is Nothing = False) Then
                            ' Poles are clipped against this girder's shared span only, not the
                            ' whole wall line.
                            Dim qtyPoleLen As Double = GirderKJPoleLen(colCrossPole, curCrossGirder, crossWallObj)

                            temp01 = temp01 + (crossWallObj.CalcLen - qtyPoleLen) * (mortarGirderHeight / 2 - wallDistance)
                            ' Formula text is extended only for positive strips, so a span fully
                            ' covered by poles adds area 0 and no text.
                            If (crossWallObj.CalcLen - qtyPoleLen) * (mortarGirderHeight / 2 - wallDistance) > 0 Then
                                formula = formula + CTDbl((crossWallObj.CalcLen - qtyPoleLen) / 1000) + "" + CTDbl((mortarGirderHeight / 2 - wallDistance) / 1000) + ""
                            End If

                            ' Same strip with no pole deduction: span 3000 and depth 80 give
                            ' 240000 here, against 200000 above when 500 lies in poles.
                            girderAreaWithoutPole = girderAreaWithoutPole + crossWallObj.CalcLen * (mortarGirderHeight / 2 - wallDistance)
                            If (crossWallObj.CalcLen * (mortarGirderHeight / 2 - wallDistance) > 0) Then
                                girderOutFormulaWithoutPole = girderOutFormulaWithoutPole + CTDbl(crossWallObj.CalcLen / 1000) + "" + CTDbl((mortarGirderHeight / 2 - wallDistance) / 1000) + ""
                            End If

                            ' The id string is the key, so a girder met again is not added twice;
                            ' checking Contains first avoids the error Collection.Add raises on a
                            ' duplicate key.
                            If QM3DCheckIdClass.colgirder.Contains(curCrossGirder.Id.IntegerValue.ToString) = False Then
                                QM3DCheckIdClass.colgirder.Add(curCrossGirder.Id.IntegerValue, curCrossGirder.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return temp01
    End Function

    ''' <summary>
    ''' Returns the total length of girderObj that lies inside crossing pole outlines, counting only
    ''' poles whose height range overlaps the girder's. Poles that IsGZZ flags, poles without an
    ''' area outline and outlines with area zero or less are skipped. A Nothing or empty pole
    ''' collection gives 0.
    ''' </summary>
    Private Function GirderKJPoleLen(ByVal colCrossPole As Collection, ByVal girderElem As Element, ByVal girderObj As CadLib.GraphicsBlock) As Double
        Dim girderUp As Integer = 0
        Dim girderDown As Integer = 0
        GirderKJPoleLen = 0
        Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, girderDown, girderUp)

        Dim bytJz As Integer = 0
        If colCrossPole Is Nothing = True OrElse colCrossPole.Count = 0 Then
            Exit Function
        End If

        Dim jd As New Judgement
        For Each curPoleElem As Element In colCrossPole
            If jd.IsGZZ(PubModule.m_doc, curPoleElem) Then
                Continue For
            End If
            Dim poleUp As Integer = 0
            Dim poleDown As Integer = 0
            Call GetPoleAbsoluteUDHeight(PubModule.m_doc, curPoleElem, poleUp, poleDown)

            If IsCross(poleUp, poleDown, girderUp, girderDown, 0) = False Then
                Continue For
            End If

            Dim PoleAreaGraphy As CadLib.GraphicsBlock = Nothing
            Call GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, curPoleElem, PoleAreaGraphy)
            If PoleAreaGraphy Is Nothing Then
                Continue For
            End If

            If PoleAreaGraphy.CalcArea <= 0 Then
                Continue For
            End If
            Dim PoleLen As Double = 0
            ' Deductions of the overlap lines on the surface of the column
            Dim PoleLineObjArr() As CadLib.GraphicsBlock = Nothing
            ' The overlap of the girder span with the pole outline comes back as line pieces, and
            ' their lengths are summed per pole.
            Call GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderObj, PoleAreaGraphy, PoleLineObjArr)
            If PoleLineObjArr Is Nothing Then
                Continue For
            End If
            For Each PoleLineObj As CadLib.GraphicsBlock In PoleLineObjArr
                PoleLen = PoleLen + PoleLineObj.CalcLen
            Next
            ' bytJz is an Integer, so the running total is rounded at each pole: 250.6 becomes
            ' 251, and adding 100.3 then gives 351.3, stored as 351.
            bytJz = bytJz + PoleLen
        Next
        Return bytJz
    End Function

    ''' <summary>
    ''' Fills girdLenWidth with one group per qualifying wall: the girder side line's span along the
    ''' wall, how far that line lies beyond the wall face, and the pole length on that span. A wall
    ''' qualifies only if it overlaps the girder in height, has a parallel polyline midline, and has
    ''' its face inside the side line's offset. The collection is replaced on entry, so any early
    ''' exit leaves the caller with an empty one.
    ''' </summary>
    Private Sub GetGirderOutWallLenWidth(ByVal colCrossWall As Collection, ByVal colCrossPole As Collection, ByVal girderElem As Element, ByVal Obj As CadLib.GraphicsBlock, ByVal girderSideBWLineGraphy As CadLib.GraphicsBlock, ByRef girdLenWidth As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        girdLenWidth = New Collection    ' Redefine
        If Obj Is Nothing = True Then
            Exit Sub
        End If

        If TypeOf Obj Is CadLib.ArcBlock Then
            ' No more treatment on arc
            Exit Sub
        End If

        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Exit Sub
        End If

        Dim beamUp As Integer = 0
        Dim beamDown As Integer = 0
        Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, beamDown, beamUp)

        ' The start and end of girderSideBWLineGraphy form the reference line; its start point is
        ' the one measured against each wall.
        Dim moveBeammiddBwLine As CadLib.PointDouble = New CadLib.PointDouble '' Reference point
        Dim beamLine As CadLib.PointDouble = New CadLib.PointDouble
        girderSideBWLineGraphy.GetBegEndPoint(moveBeammiddBwLine, beamLine)

        For Each curCrossWall As Element In colCrossWall

            ' Query single Element Updown Height
            Dim bytUpHeight As Integer = 0
            Dim bytDownHeight As Integer = 0
            Call GetWallAbsoluteUDHeight(PubModule.m_doc, curCrossWall, bytUpHeight, bytDownHeight)


            If IsCross(beamUp, beamDown, bytUpHeight, bytDownHeight, 0) = False Then
                Continue For
            End If


            Dim wallBlock As CadLib.GraphicsBlock = Nothing
            wallBlock = GetWallMidlineObj(curCrossWall)

            If wallBlock Is Nothing = False Then
                If TypeOf wallBlock Is CadLib.PolyLineBlock Then
                    Dim wallFirstPoint As New CadLib.PointDouble
                    Dim wallEndPoint As New CadLib.PointDouble
                    wallBlock.GetBegEndPoint(wallFirstPoint, wallEndPoint)
                    If IsParallel(moveBeammiddBwLine, beamLine, wallFirstPoint, wallEndPoint) = True Then
                        ' Ok
                    Else
                        Continue For
                    End If

                    ' Offset from the wall midline to the side line's start point.
                    Dim wallDistance As Double = GetPtToLine(wallFirstPoint, wallEndPoint, moveBeammiddBwLine)    ' Distance between girder and side line
                    ' Get mortar girdeBWLineThickness of the
                    Dim mortarGirderWidth As Integer = GetWallPlyByType(PubModule.m_doc, curCrossWall)

                    ' Out-of-wall width is the offset minus half the wall thickness. Offset 250
                    ' with thickness 200 gives 150, while an offset of 100 or less here adds
                    ' nothing.
                    If wallDistance - mortarGirderWidth / 2 > 0 Then
                        ' The side line is moved by the offset onto the wall midline, then clipped
                        ' to the wall to get the shared span.
                        Dim crossWallObj As CadLib.GraphicsBlock = GetCrossPartObj(GetMoveObj(girderSideBWLineGraphy, CInt(wallDistance), wallFirstPoint), wallBlock)
                        If (crossWallObj Is Nothing = False) Then
                            Dim PoleLineObjArr() As CadLib.GraphicsBlock = Nothing
                            ' Pole length is taken along this wall element on the shared span,
                            ' with False as the flag where Getgirder passes True.
                            Dim GirderPoleLen As Double = CalcPoleLen(colCrossPole, curCrossWall, crossWallObj, False, PoleLineObjArr)

                            ' Entries are added in the fixed order length, width, pole length, so
                            ' readers must take them in groups of three.
                            girdLenWidth.Add(crossWallObj.CalcLen)
                            girdLenWidth.Add(wallDistance - mortarGirderWidth / 2)
                            girdLenWidth.Add(GirderPoleLen)
                            If QM3DCheckIdClass.colgirder.Contains(girderElem.Id.IntegerValue.ToString) = False Then
                                QM3DCheckIdClass.colgirder.Add(girderElem.Id.IntegerValue, girderElem.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets width to half of GirderWidth minus the distance from CurObj's start point to the girder
    ''' line, floored at zero. Width 300 with distance 100 gives 50; distance 200 gives -50, which
    ''' is clamped to 0.
    ''' </summary>
    Private Sub GetGirderOutWallWidth(ByVal GirderObj As CadLib.GraphicsBlock, ByVal CurObj As CadLib.GraphicsBlock, ByVal WallObj As CadLib.GraphicsBlock, ByVal GirderWidth As Integer, ByRef width As Double)
        Dim Point2Da As New CadLib.PointDouble
        Dim Point2Db As New CadLib.PointDouble
        Call GirderObj.GetBegEndPoint(Point2Da, Point2Db)
        Dim point2dc As New CadLib.PointDouble
        Dim Point2dd As New CadLib.PointDouble
        Call CurObj.GetBegEndPoint(point2dc, Point2dd)
        width = GirderWidth / 2 - GraphicsMathLib.ComponentMath.GetPtToLine(Point2Da, Point2Db, point2dc)
        If width < 0 Then
            width = 0
        End If

    End Sub

    ''' <summary>
    ''' Appends one slot to each of upHeight, downHeight and girderOutWallWidth, so repeated calls
    ''' keep the three arrays the same length. When the girder's and the wall's absolute height
    ''' ranges intersect, the slots get the overlap range and the girder's reach past curObj.
    ''' Otherwise the slots stay 0.
    ''' </summary>
    Private Sub GetGirderParam(ByVal curObj As CadLib.GraphicsBlock, ByVal girderElem As Element, ByVal wallElem As Element, ByRef girderOutWallWidth() As Double, ByRef upHeight() As Integer, ByRef downHeight() As Integer)
        ' Query single Element Updown Height
        Dim bytUpHeight As Integer = 0
        Dim bytDownHeight As Integer = 0
        Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, bytDownHeight, bytUpHeight)

        ' The wall heights go into intoutUpHeight and intOutDownheight, up-then-down, for the
        ' intersection test below.
        GetWallAbsoluteUDHeight(PubModule.m_doc, wallElem, intoutUpHeight, intOutDownheight)

        Dim girderOutUpHeight As Integer = 0
        Dim girderOutDownHeight As Integer = 0
        If upHeight Is Nothing Then
            ReDim upHeight(0)
            ReDim downHeight(0)
        Else
            ' ReDim Preserve to the current Length adds exactly one element: length 3 becomes 4,
            ' with the old values kept.
            ReDim Preserve upHeight(upHeight.Length)
            ReDim Preserve downHeight(downHeight.Length)
        End If
        If girderOutWallWidth Is Nothing = True Then
            ReDim girderOutWallWidth(0)
        Else
            ReDim Preserve girderOutWallWidth(girderOutWallWidth.Length)
        End If

        ' IsCrossAbsoluteHeight returns the overlapping part of the two ranges through its last
        ' two arguments.
        If IsCrossAbsoluteHeight(bytUpHeight, bytDownHeight, intoutUpHeight, intOutDownheight, girderOutUpHeight, girderOutDownHeight) = True Then
            upHeight(upHeight.Length - 1) = girderOutUpHeight
            downHeight(downHeight.Length - 1) = girderOutDownHeight
            Dim mortarWidth As Integer = 0
            ' mortarWidth receives the fourth output of GetGriderHeight, the same slot the area
            ' methods use as girder height, and it is passed on as GirderWidth.
            Call GetGriderHeight(PubModule.m_doc, girderElem, 0, mortarWidth, Nothing)
            Dim girderLineGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)

            ' The result is written straight into the slot just appended.
            Call GetGirderOutWallWidth(girderLineGraphy, curObj, Nothing, mortarWidth, girderOutWallWidth(girderOutWallWidth.Length - 1))
        End If
    End Sub

    ''' <summary>
    ''' For each girder that is parallel to curObj and overlaps the decoration height range, appends
    ''' data to the parallel ByRef arrays. These are its shared span, pole deduction, colCrossTwall
    ''' length, sub-girder length and area, height overlap, out-of-wall width and bottom area. The
    ''' girder's id is then registered in col3DCheckId. Nothing happens without a wall element or
    ''' girders.
    ''' </summary>
    Private Sub Getgirder(ByVal colCrossGirder As Collection, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal curObj As CadLib.GraphicsBlock, ByVal wallElem As Element, ByRef upHeight() As Integer, ByRef downHeight() As Integer, ByRef girderOutWallWidth() As Double, ByRef GirderLen() As Integer, ByRef subPoleLen() As Double, ByRef subTwallLen() As Double, ByRef subGirderLen() As Double, ByRef subGirderArea() As Double, ByRef subGirderBottomArea() As Double, ByRef subBottomGirderArea As Collection, ByRef col3DCheckId As Collection, ByVal countItem As String)
        If wallElem Is Nothing Then Exit Sub

        If colCrossGirder Is Nothing = True Then Exit Sub

        If colCrossGirder.Count = 0 Then Exit Sub

        Dim intLineDecoUpheight As Integer = lineDecoUpheight
        Dim intLineDecoDownheight As Integer = lineDecoDownheight
        'Coordinates of girderBWLineat both ends of the
        Dim moveBeammiddBwLine As New CadLib.PointDouble '' Reference point
        Dim beamLine As New CadLib.PointDouble
        ' curObj's start and end form the reference line that girder lines are moved onto.
        curObj.GetBegEndPoint(moveBeammiddBwLine, beamLine)
        GetComponentClassName(curEle, PubModule.m_doc, "Wall")

        ' Starts False once per call and is handed to GetSubGirderLen for every girder in turn.
        Dim isUseLine As Boolean = False        '是否使用数线体积
        For Each curCrossGirder As Element In colCrossGirder ' Multiple beams pass through the walls
            ' Query single Element Updown Height
            Dim bytUpHeight As Integer = 0
            Dim bytDownHeight As Integer = 0
            Call GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curCrossGirder, bytDownHeight, bytUpHeight)
            If IsCross(intLineDecoUpheight, intLineDecoDownheight, bytUpHeight, bytDownHeight, 0) = False Then
                Continue For
            End If
            Dim beamBlock As CadLib.GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curCrossGirder)
            If beamBlock IsNot Nothing Then
                Dim beamFirstPoint As New CadLib.PointDouble
                Dim beamEndPoint As New CadLib.PointDouble
                beamBlock.GetBegEndPoint(beamFirstPoint, beamEndPoint)
                If IsParallel(beamFirstPoint, beamEndPoint, moveBeammiddBwLine, beamLine) = True Then
                    ' The girder line is moved by its distance to the reference line, toward the
                    ' reference start point, so it lies on curObj's line before clipping.
                    Dim mBeamBlock As CadLib.GraphicsBlock = GetMoveObj(beamBlock, CInt(GetPtToLine(moveBeammiddBwLine, beamLine, beamFirstPoint)), moveBeammiddBwLine)
                    If mBeamBlock Is Nothing = False Then
                        ' These five arrays grow before the clip test, so a girder whose clip
                        ' fails still gets a slot holding 0 in each.
                        If GirderLen Is Nothing Then
                            ReDim GirderLen(0)
                        Else
                            ReDim Preserve GirderLen(GirderLen.Length)
                        End If
                        If subPoleLen Is Nothing Then
                            ReDim subPoleLen(0)
                        Else
                            ReDim Preserve subPoleLen(subPoleLen.Length)
                        End If

                        If subTwallLen Is Nothing Then
                            ReDim subTwallLen(0)
                        Else
                            ReDim Preserve subTwallLen(subTwallLen.Length)
                        End If

                        If subGirderLen Is Nothing Then
                            ReDim subGirderLen(0)
                        Else
                            ReDim Preserve subGirderLen(subGirderLen.Length)
                        End If

                        If subGirderArea Is Nothing Then
                            ReDim subGirderArea(0)
                        Else
                            ReDim Preserve subGirderArea(subGirderArea.Length)
                        End If

                        Dim crossWallObj As CadLib.GraphicsBlock = GetCrossPartObj(mBeamBlock, curObj)
                        If (crossWallObj Is Nothing = False) Then
                            Dim PoleLineObjArr() As CadLib.GraphicsBlock = Nothing
                            Dim subQtyPoleLen As Double
                            ' True is passed here, and the pole pieces along the span come back in
                            ' PoleLineObjArr for the two length routines below.
                            subQtyPoleLen = CalcPoleLen(colCrossPole, wallElem, crossWallObj, True, PoleLineObjArr)

                            ' GirderLen is Integer, so the span length is rounded when stored.
                            GirderLen(GirderLen.Length - 1) = crossWallObj.CalcLen
                            subPoleLen(subPoleLen.Length - 1) = subQtyPoleLen
                            ' Getting wall length and tie beam area
                            Dim beamBottomArea As Double = 0.0
                            ' This call also fills this girder's subGirderArea slot and
                            ' beamBottomArea.
                            subGirderLen(subGirderLen.Length - 1) = GetSubGirderLen(colCrossGirder, curObj, curCrossGirder, PoleLineObjArr, subGirderArea(subGirderArea.Length - 1), beamBottomArea, isUseLine, countItem)

                            Dim wallLen As Double = 0.0
                            ' A new QM3DCheckIdClass is passed, so any ids CalcLCWallLen records
                            ' are not kept.
                            CalcLCWallLen(colCrossTwall, curCrossGirder, wallLen, 0, PoleLineObjArr, wallElem, New QM3DCheckIdClass)
                            subTwallLen(subTwallLen.Length - 1) = wallLen

                            ' Appends the height overlap and out-of-wall width. These arrays and
                            ' subGirderBottomArea grow only when a span was found, so their
                            ' indices match the first five arrays only while every clip succeeds.
                            GetGirderParam(curObj, curCrossGirder, wallElem, girderOutWallWidth, upHeight, downHeight)
                            If subGirderBottomArea Is Nothing Then
                                ReDim subGirderBottomArea(0)
                            Else
                                ReDim Preserve subGirderBottomArea(subGirderBottomArea.Length)
                            End If
                            ' The bottom area scales by the out-of-wall width just stored:
                            ' beamBottomArea 2000 with width 50 gives 100000.
                            subGirderBottomArea(subGirderBottomArea.Length - 1) = beamBottomArea * girderOutWallWidth(girderOutWallWidth.Length - 1)

                            ' A wall length under 1 keeps the girder's values but leaves its id
                            ' out of col3DCheckId.
                            If subTwallLen(subTwallLen.Length - 1) < 1 Then ' will no greater than 1 mm is recognized by mistake
                                Continue For
                            End If

                            If col3DCheckId.Contains(curCrossGirder.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(curCrossGirder.Id.IntegerValue, curCrossGirder.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                Else
                    Continue For
                End If
            End If
        Next
    End Sub


End Class
