' Turns beam and wall centerlines on a level into floor elements by converting them to a 2D
' drawing in millimetres, finding its closed loops, and creating one floor per chosen loop. Each
' entry point collects Revit curves, converts feet to millimetres (304.8 mm per foot) and draws
' them into a GraphicsBlockDataClass. A CloseClassNew built from that drawing then finds the
' closed loops. GetMidBoard keeps only the loop around each picked point, while the
' AutoCreateFloor variants try every loop. GetMbr and GetOrderLine choose the edge that
' GetCloseAreaByPt starts tracing from.
Imports System.Math

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Imports CadLib
Imports CadLib.CadCore
Imports CadLib.LayerCore

Imports System.IO


Partial Public Class GeometryClass


    ''' <summary>
    ''' Handles picked points one at a time and returns False as soon as one fails. Floors already
    ''' created for earlier points are kept when that happens. For each point the whole centerline
    ''' drawing is rebuilt, the loop around the point is found, and one floor is created for it.
    ''' </summary>
    Public Shared Function GetMidBoard(ByVal app As UIApplication, ByVal doc As Document, _
                                            ByVal ClassNames As String(), ByVal Pts As Collection, ByVal type As ElementType,
                                            ByVal FloorTypeIndex As Integer, ByVal CurveDatas As List(Of CustomCurveData), _
                                            ByVal ruleInt As Integer, ByVal offset As Double) As Boolean
        ' Counts the outer points, but the same variable is reused as the counter of the widening
        ' search loop further down.
        Dim ik As Integer = 0
        For Each pt As XYZ In Pts
            ik += 1
            ' Revit works in feet, so the point is scaled by 304.8 to millimetres. For example, X
            ' = 10 ft becomes 3048 mm. Only X and Y are kept because the loop search is planar.
            Dim ptTemp As PointDouble = New PointDouble(pt.X * 304.8, pt.Y * 304.8)
            ' The level is resolved from the active view's level for every point, and the method
            ' stops with False if no floor level is found.
            Dim OnLevel As Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
            Dim mid As Double = 0

            If OnLevel Is Nothing Then
                Return False
            End If

            ' When there is a level above, its elevation is used. Otherwise a fixed offset above
            ' the current level's elevation (in feet) is used instead.
            Dim NextLevel As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, OnLevel)
            If NextLevel Is Nothing Then
                mid = OnLevel.Elevation + 9.842519685
            Else
                mid = NextLevel.Elevation
            End If

            ' With no centerlines at all there can be no loop. The message says the centerlines
            ' did not form a closed region, and it also mentions walls when the class names
            ' include the wall family entry.
            If CurveDatas.Count = 0 Then
                If ClassNames.Contains("墙族") = True Then
                    MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")

                Else
                    MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")
                End If
                Return False
            End If

            Dim file As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"

            Dim cadObj As New CadCore
            Dim Graphics As New GraphicsMathLib.GraphicsBlockDataClass
            Dim ids As New List(Of ElementId)


            ' Each line or arc is passed through ExtendCurve with m_AutoFloor_RangeValue and
            ' converted to millimetres before drawing. Curves of any other type are not drawn, but
            ' their host id is still added to ids.
            For Each CurveData As CustomCurveData In CurveDatas
                If TypeOf (CurveData.Curve) Is Line Then
                    Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                    Dim startPoint As PointDouble = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
                    Dim endPoint As PointDouble = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
                    ' Only for ruleInt -1 or 1 is a host-derived width drawn with each curve. For
                    ' other rules the curve is drawn as a bare line or arc.
                    If ruleInt = -1 OrElse ruleInt = 1 Then
                        Dim el As Element = doc.GetElement(CurveData.HostElemId)
                        Dim width_ As Double = 0
                        ' For walls the width is Wall.Width. For structural framing it is the
                        ' type's "b" parameter, read only when that parameter exists. For any
                        ' other host the width stays 0. Both widths are converted from feet to
                        ' millimetres.
                        If el.GetType Is GetType(Wall) Then
                            width_ = CType(el, Wall).Width * 304.8
                        ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                            If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                                width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                            End If
                        End If
                        ' The tag passed here is the host element id multiplied by ten, so host
                        ' 1234 gives 12340.
                        Graphics.DrawLine(startPoint, endPoint, CurveData.HostElemId.IntegerValue * 10, width_)
                    Else
                        Graphics.DrawLine(startPoint, endPoint)
                    End If
                ElseIf TypeOf (CurveData.Curve) Is Arc Then
                    Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                    Dim circleArc As Arc = curve
                    ' For arcs, the centre (in mm), the radius (in mm) and an angle range are
                    ' drawn. startPoint here holds the centre, not an endpoint.
                    Dim startPoint As PointDouble = New PointDouble(circleArc.Center.X * 304.8, circleArc.Center.Y * 304.8)
                    Dim startangle As Double = 0, endangle As Double = 90
                    ' TransAngle receives the arc together with the angle variables, which start
                    ' at 0 and 90.
                    RevitCXConversionLib.TransformGraphy.TransAngle(circleArc, startangle, endangle)
                    If ruleInt = -1 OrElse ruleInt = 1 Then
                        Dim el As Element = doc.GetElement(CurveData.HostElemId)
                        Dim width_ As Double = 0
                        If el.GetType Is GetType(Wall) Then
                            width_ = CType(el, Wall).Width * 304.8
                        ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                            If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                                width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                            End If
                        End If
                        Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle, CurveData.HostElemId.IntegerValue * 10, width_)
                    Else
                        Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle)
                    End If
                End If

                ids.Add(CurveData.HostElemId)
            Next

            Dim closeClass As New GraphicsMathLib.CloseClassNew
            Dim AddLine As Collection = Nothing
            Dim DelLine As Collection = Nothing
            Dim ArgeMin As Double = 0
            Dim ArgeList() As Collection = Nothing

            ' SetData must come before GetAllClose, because the loop search runs on the key list
            ' and block dictionary filled by the drawing calls above.
            closeClass.SetData(Graphics.Tkeylist, Graphics.BlockInfoDic)
            closeClass.GetAllClose(ArgeList)

            ' No closed loop anywhere in the drawing ends this point, and the whole call, with the
            ' same message as an empty curve list.
            If ArgeList Is Nothing OrElse ArgeList.Count = 0 Then
                If ClassNames.Contains("墙族") = True Then
                    MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")

                Else
                    MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")
                End If

                Return False
            End If

            ' Widens the search up to ten times by 3000 mm per step, giving half-widths of 3000,
            ' 6000 and so on up to 30000 mm. Failures before the tenth try just continue with a
            ' wider strip. Only the tenth failure shows the message and returns False.
            For ik = 1 To 10
                Dim mbr As New CadLib.MBRVar

                ' Builds a horizontal strip through the picked point, spanning plus or minus the
                ' current half-width in X.
                Call GetMbr(ptTemp, 3000 * ik, mbr)
                Dim LayersList() As Integer = Nothing
                ' Collects the drawn objects that fall inside the strip. Both a False result and
                ' an empty list count as a miss for this width.
                If Graphics.GetLayerObj(mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, LayersList) = False Then
                    If ik = 10 Then
                        If ClassNames.Contains("墙族") = True Then
                            MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")

                        Else
                            MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")
                        End If
                        Return False
                    End If
                    Continue For
                End If

                If LayersList Is Nothing OrElse LayersList.Length = 0 Then
                    If ik = 10 Then
                        If ClassNames.Contains("墙族") = True Then
                            MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")

                        Else
                            MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")
                        End If
                        Return False
                    End If
                    Continue For
                End If

                Dim refid As Integer = 0
                ' ArgeMin starts at 0, so any edge whose crossing lies at or left of the point can
                ' be chosen. GetOrderLine also writes the chosen gap back into ArgeMin, which
                ' raises the minimum for the next widening step.
                Call GetOrderLine(Graphics, ptTemp, LayersList, ArgeMin, refid)
                ' Starting from the chosen reference edge, the loop that encloses the point is
                ' traced into AddLine. An empty AddLine counts as a miss, just like an empty
                ' strip.
                closeClass.GetCloseAreaByPt(refid, ptTemp, AddLine, DelLine)

                If AddLine Is Nothing OrElse AddLine.Count = 0 Then
                    If ik = 10 Then
                        If ClassNames.Contains("墙族") = True Then
                            MsgBox("由梁和墙的中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")

                        Else
                            MsgBox("由梁中心线未形成一个闭合区间，请核查模型进行调整后重新布置。", MsgBoxStyle.OkOnly, "提示")
                        End If
                        Return False
                    End If
                    Continue For
                End If

                Dim objids() As Integer = Nothing
                ' The ids come from all loops found by GetAllClose, not only the loop enclosing
                ' the point.
                Call GetOutfid(ArgeList, objids)

                ' Rule -1 builds the floor through the CadCore-based routine. Any other rule uses
                ' the routine that works on the drawing directly. Both calls pass bCover as False
                ' and the following flag as True.
                If ruleInt = -1 Then
                    Call CreateOutMidBoard1(app, doc, cadObj, closeClass, AddLine, objids, type, OnLevel, 1, True, offset, False, True, Nothing)
                Else
                    Call CreateOutMidBoard(app, doc, Graphics, AddLine, objids, type, OnLevel, 1, offset, False, True, Nothing)
                End If
                ' The first width that yields a loop creates the floor and stops the search for
                ' this point.
                Exit For
            Next
            ' The CadCore object is created anew for each point and cancelled once that point has
            ' been handled.
            cadObj.Cancel()
        Next
        Return True

    End Function

    ''' <summary>
    ''' The result has zero height: YMin and YMax both equal pt.Y. With pt.X = 5000 and Width =
    ''' 3000, X runs from 2000 to 8000.
    ''' </summary>
    Public Shared Sub GetMbr(ByVal pt As PointDouble, ByVal Width As Integer, ByRef mbr As CadLib.MBRVar)
        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width

        mbr.YMin = pt.Y
        mbr.YMax = pt.Y
    End Sub

    ''' <summary>
    ''' Picks from fids the drawn edge crossed by a horizontal line through pt whose crossing lies
    ''' the smallest distance to the left of pt, but at least minLength. minLength is both read and
    ''' written: on return it holds the chosen gap, or 0 if nothing qualified. refid is left
    ''' unchanged when no edge qualifies.
    ''' </summary>
    Public Shared Sub GetOrderLine(ByVal graphics As GraphicsMathLib.GraphicsBlockDataClass, ByVal pt As PointDouble, ByVal fids() As Integer, ByRef minLength As Double, ByRef refid As Integer)
        Dim g As CadLib.GraphicsBlock = Nothing
        Dim oid As Integer = 0

        Dim ptBegin As PointDouble = pt
        Dim ptEnd As PointDouble = pt

        ' The second point of the probe line lies 5000 mm to the right of pt at the same Y, which
        ' fixes the line's direction for the intersection helpers.
        ptEnd.X = ptEnd.X + 5000

        ' Starts at MaxValue so that the first qualifying crossing always wins, and so that "no
        ' candidate" can be detected at the end.
        Dim mValue As Double = Double.MaxValue
        For i As Integer = 0 To fids.Count - 1
            oid = fids(i)
            ' Ids are looked up directly in BlockInfoDic, so every id in fids is expected to be a
            ' key there. Entries with a null object are skipped.
            g = graphics.BlockInfoDic.Item(oid).obj
            If g Is Nothing Then Continue For

            Dim pointTemp As New PointDouble

            If TypeOf (g) Is PolyLineBlock Then
                ' For polylines only the first two points are treated as the edge. A crossing that
                ' IsBreakLine rejects for that segment is ignored.
                pointTemp = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(CType(g, PolyLineBlock).ps(0), CType(g, PolyLineBlock).ps(1), ptBegin, ptEnd)
                If GraphicsMathLib.ComponentMath.IsBreakLine(CType(g, PolyLineBlock).ps(0), CType(g, PolyLineBlock).ps(1), pointTemp) = False Then Continue For

                ' The gap is pt.X minus the crossing's X, so only crossings at least minLength to
                ' the left count. For example, with pt.X = 5000 and crossings at 4200 and 3100
                ' (minLength 0), the 800 mm gap wins.
                If pt.X - pointTemp.X >= minLength Then
                    If (pt.X - pointTemp.X) < mValue Then
                        mValue = pt.X - pointTemp.X

                        refid = oid
                    End If
                End If
            ElseIf TypeOf (g) Is ArcBlock Then
                Dim pts() As PointDouble = Nothing
                ' The arc's centre and radius are recovered from its bounding rectangle rather
                ' than read from the block.
                Dim arcPOt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(g.DblMbr)
                Dim iradius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(g.DblMbr)
                ' Mirrors the stored angles and swaps them, so the range stays ordered from low to
                ' high. For example, start 30 and end 90 become 270 to 330.
                Dim startAngle As Double = 360 - CType(g, ArcBlock).EndAng
                Dim endangle As Double = 360 - CType(g, ArcBlock).StartAng
                Call GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(ptBegin, ptEnd, arcPOt, iradius, startAngle, endangle, pts)

                For j As Integer = 0 To pts.Length - 1
                    ' A line can cross the full circle up to twice. Each crossing is kept only if
                    ' IsBreakArc places it on the arc's angle range, and then the same gap rule as
                    ' for lines applies.
                    If GraphicsMathLib.ComponentMath.IsBreakArc(arcPOt, iradius, startAngle, endangle, pts(j)) = False Then Continue For

                    pointTemp = pts(j)
                    If pt.X - pointTemp.X >= minLength Then
                        If (pt.X - pointTemp.X) < mValue Then
                            mValue = pt.X - pointTemp.X

                            refid = oid
                        End If
                    End If
                Next
            Else

            End If
        Next

        ' Both the no-edges case and the no-crossing case leave mValue at MaxValue and report a
        ' gap of 0.
        If mValue = Double.MaxValue Then
            minLength = 0
        Else
            minLength = mValue
        End If
    End Sub


    ''' <summary>
    ''' Splits an area object into edge objects. A polyline becomes one constructed segment per
    ''' edge, a union returns its member objects, and null or any other type gives Nothing.
    ''' </summary>
    Shared Function TransAreaobjToLineObj(ByVal areaObj As CadLib.GraphicsBlock) As List(Of CadLib.GraphicsBlock)
        If areaObj Is Nothing Then Return Nothing

        If TypeOf (areaObj) Is PolyLineBlock Then
            Dim polylineObj As PolyLineBlock = areaObj
            Dim objs As New List(Of CadLib.GraphicsBlock)
            ' With n points this makes n-1 segments. The last stored point is never read, because
            ' the final segment runs from ps(n-2) back to ps(0). With 5 points the edges are 0-1,
            ' 1-2, 2-3 and 3-0.
            For i As Integer = 0 To polylineObj.ps.Length - 2
                Dim lineObj As CadLib.GraphicsBlock = Nothing
                If i < polylineObj.ps.Length - 2 Then
                    lineObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(polylineObj.ps(i), polylineObj.ps(i + 1))
                Else
                    lineObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(polylineObj.ps(i), polylineObj.ps(0))
                End If

                objs.Add(lineObj)
            Next

            Return objs
        ElseIf TypeOf (areaObj) Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = areaObj
            Dim objs As New List(Of CadLib.GraphicsBlock)

            For Each obj As CadLib.GraphicsBlock In unionObj.data
                objs.Add(obj)
            Next

            Return objs
        End If


        Return Nothing
    End Function

#Region "自动布置地面"

    ''' <summary>
    ''' Creates one floor per closed loop found among the centerlines on OnLevel. It returns only
    ''' the floors that were actually created. When crs is supplied, a CheckResult with a non-empty
    ''' FailReason is appended for each failed loop. An empty list is returned when no curves or no
    ''' loops are found.
    ''' </summary>
    Public Shared Function AutoCreateFloor(ByVal app As UIApplication, ByVal doc As Document, ByVal OnLevel As Level, _
                                     ByVal ClassNames As String(), ByVal type As ElementType,
                                     ByVal bCover As Boolean, _
                                     ByVal ruleInt As Integer, ByVal offset As Double,
                                     Optional ByRef crs As List(Of CheckResult) = Nothing) As List(Of Element)
        Dim file As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"
        Dim floorculist As List(Of Element) = New List(Of Element)() '记录所布置的楼板
        Dim cadObj As New CadCore
        ' The layer number is asked for in the range 1 to 99.
        Dim layer As Integer = cadObj.GetRealFno(1, 99) '0、100 区间预留
        Dim Graphics As New GraphicsMathLib.GraphicsBlockDataClass
        ' Curves are gathered for the given level and class names, then drawn with the same
        ' ruleInt width rules as in GetMidBoard.
        Dim CurveDatas As List(Of CustomCurveData) = GetAllCurves(doc, OnLevel, ClassNames)
        If CurveDatas Is Nothing OrElse CurveDatas.Count = 0 Then
            Return floorculist
        End If
        For Each CurveData As CustomCurveData In CurveDatas
            If TypeOf (CurveData.Curve) Is Line Then
                Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                Dim startPoint As PointDouble = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
                Dim endPoint As PointDouble = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
                If ruleInt = -1 OrElse ruleInt = 1 Then
                    Dim el As Element = doc.GetElement(CurveData.HostElemId)
                    Dim width_ As Double = 0
                    If el.GetType Is GetType(Wall) Then
                        width_ = CType(el, Wall).Width * 304.8
                    ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                            width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                        End If
                    End If
                    Graphics.DrawLine(startPoint, endPoint, CurveData.HostElemId.IntegerValue * 10, width_)
                Else
                    Graphics.DrawLine(startPoint, endPoint)
                End If
            ElseIf TypeOf (CurveData.Curve) Is Arc Then
                Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                Dim circleArc As Arc = curve
                Dim startPoint As PointDouble = New PointDouble(circleArc.Center.X * 304.8, circleArc.Center.Y * 304.8)
                Dim startangle As Double = 0, endangle As Double = 90
                RevitCXConversionLib.TransformGraphy.TransAngle(circleArc, startangle, endangle)
                If ruleInt = -1 OrElse ruleInt = 1 Then
                    Dim el As Element = doc.GetElement(CurveData.HostElemId)
                    Dim width_ As Double = 0
                    If el.GetType Is GetType(Wall) Then
                        width_ = CType(el, Wall).Width * 304.8
                    ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                            width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                        End If
                    End If
                    Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle, CurveData.HostElemId.IntegerValue * 10, width_)
                Else
                    Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle)
                End If
            End If

        Next

        Dim closeClass As New GraphicsMathLib.CloseClassNew
        Dim ArgeList() As Collection = Nothing

        closeClass.SetData(Graphics.Tkeylist, Graphics.BlockInfoDic)
        closeClass.GetAllClose(ArgeList)
        ' With no loops the selection is cleared and an empty list is returned. The CadCore object
        ' is not cancelled on this path.
        If ArgeList Is Nothing OrElse ArgeList.Length = 0 Then
            cadObj.ClearSelected(True)
            Return floorculist
        End If
        Dim objids() As Integer = Nothing
        ' Outer ids are computed once for all loops and shared by every floor creation in the loop
        ' below.
        Call GetOutfid(ArgeList, objids)
        For i As Integer = 0 To ArgeList.Length - 1
            Dim cr As CheckResult = New CheckResult()
            cr.FunctionName = "布置楼板"
            Dim floor As Element = Nothing
            If ruleInt = -1 Then
                ' Exceptions from floor creation are not caught here, so one failing loop ends the
                ' whole run.
                floor = CreateOutMidBoard1(app, doc, cadObj, closeClass, ArgeList(i), objids, type, OnLevel, 1, True, offset, bCover, False, cr)
            Else
                floor = CreateOutMidBoard(app, doc, Graphics, ArgeList(i), objids, type, OnLevel, 1, offset, bCover, False, cr)
            End If
            If floor IsNot Nothing Then
                floorculist.Add(floor)
            End If
            ' VB string comparison treats Nothing and "" as equal, so this keeps only results that
            ' have a real failure reason.
            If crs IsNot Nothing AndAlso cr.FailReason <> vbNullString AndAlso cr.FailReason <> "" Then
                crs.Add(cr)
            End If
        Next
        cadObj.Cancel()
        Return floorculist

    End Function

    ''' <summary>
    ''' Follows the same flow as AutoCreateFloor but uses the _New helpers, guards each loop's floor
    ''' creation with its own Try, and ends by cancelling the shared PubModule.CadObj instead of a
    ''' local CadCore.
    ''' </summary>
    Public Shared Function AutoCreateFloor_New(ByVal app As UIApplication, ByVal doc As Document, ByVal OnLevel As Level, _
                                     ByVal ClassNames As String(), ByVal type As ElementType,
                                     ByVal bCover As Boolean, _
                                     ByVal ruleInt As Integer, ByVal offset As Double,
                                     Optional ByRef crs As List(Of CheckResult) = Nothing) As List(Of Element)

        Dim floorculist As List(Of Element) = New List(Of Element)() '记录所布置的楼板

        Dim Graphics As New GraphicsMathLib.GraphicsBlockDataClass
        Dim CurveDatas As List(Of CustomCurveData) = GetAllCurves(doc, OnLevel, ClassNames)

        If CurveDatas Is Nothing OrElse CurveDatas.Count = 0 Then
            Return floorculist
        End If

        For Each CurveData As CustomCurveData In CurveDatas
            If TypeOf (CurveData.Curve) Is Line Then
                Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                Dim startPoint As PointDouble = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
                Dim endPoint As PointDouble = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
                If ruleInt = -1 OrElse ruleInt = 1 Then
                    Dim el As Element = doc.GetElement(CurveData.HostElemId)
                    Dim width_ As Double = 0
                    If el.GetType Is GetType(Wall) Then
                        width_ = CType(el, Wall).Width * 304.8
                    ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                            width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                        End If
                    End If
                    Graphics.DrawLine(startPoint, endPoint, CurveData.HostElemId.IntegerValue * 10, width_)
                Else
                    Graphics.DrawLine(startPoint, endPoint)
                End If
            ElseIf TypeOf (CurveData.Curve) Is Arc Then
                Dim curve = GeometryMath.ExtendCurve(CurveData.Curve, m_AutoFloor_RangeValue, 2)
                Dim circleArc As Arc = curve
                Dim startPoint As PointDouble = New PointDouble(circleArc.Center.X * 304.8, circleArc.Center.Y * 304.8)
                Dim startangle As Double = 0, endangle As Double = 90
                RevitCXConversionLib.TransformGraphy.TransAngle(circleArc, startangle, endangle)
                If ruleInt = -1 OrElse ruleInt = 1 Then
                    Dim el As Element = doc.GetElement(CurveData.HostElemId)
                    Dim width_ As Double = 0
                    If el.GetType Is GetType(Wall) Then
                        width_ = CType(el, Wall).Width * 304.8
                    ElseIf el.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        If RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b") IsNot Nothing Then
                            width_ = RevitLibIxreVik.RevitVersionClass.GetElemParameter(doc.GetElement(el.GetTypeId), "b").AsDouble * 304.8
                        End If
                    End If
                    Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle, CurveData.HostElemId.IntegerValue * 10, width_)
                Else
                    Graphics.DrawArc(startPoint, circleArc.Radius * 304.8, startangle, endangle)
                End If
            End If

        Next

        Dim closeClass As New GraphicsMathLib.CloseClassNew
        Dim ArgeList() As Collection = Nothing
        closeClass.SetData(Graphics.Tkeylist, Graphics.BlockInfoDic)
        closeClass.GetAllClose(ArgeList)
        ' Returns an empty list without any CadCore cleanup, since this version never creates a
        ' local CadCore.
        If ArgeList Is Nothing OrElse ArgeList.Length = 0 Then
            Return floorculist
        End If
        Dim objids() As Integer = Nothing
        ' Outer ids come from GetOutfid_New instead of GetOutfid.
        GetOutfid_New(ArgeList, objids)
        For i As Integer = 0 To ArgeList.Length - 1

            Dim cr As CheckResult = New CheckResult()
            cr.FunctionName = "布置楼板"

            Dim floor As Element = Nothing
            ' An exception while creating one loop's floor is recorded as that loop's FailReason,
            ' and processing moves on to the remaining loops.
            Try
                If ruleInt = -1 Then
                    floor = CreateOutMidBoard1_New(app, doc, closeClass, ArgeList(i), objids, type, OnLevel, 1, True, offset, bCover, False, cr)
                Else
                    floor = CreateOutMidBoard_New(app, doc, Graphics, ArgeList(i), objids, type, OnLevel, 1, offset, bCover, False, cr)
                End If

            Catch ex As Exception
                ' Only the exception message is kept. The failure is then reported through crs by
                ' the check below, as long as crs was supplied.
                cr.FailReason = ex.Message
            End Try

            If floor IsNot Nothing Then
                floorculist.Add(floor)
            End If
            If crs IsNot Nothing AndAlso cr.FailReason <> vbNullString AndAlso cr.FailReason <> "" Then
                crs.Add(cr)
            End If
        Next
        ' The cancel goes to the shared module-level CadObj, because the rule -1 path here is not
        ' given a CadCore instance.
        GraphicsMathLib.PubModule.CadObj.Cancel()
        Return floorculist

    End Function


#End Region

End Class
