' Builds the planar outline of a formwork board strip as Revit curves at a level's elevation,
' starting from a 1-based Collection of UserPointNew vertices whose Tkey links each vertex to a
' CAD block. CreateOutMidBoardCa walks the vertices corner by corner. Each incoming and outgoing
' segment is rebuilt as a line or arc graphic with an optional half board width, and
' GetBoradPartGraphy supplies the corner pieces that become lines and arcs. CreateOutMidBoard1Ca
' instead hands the vertices to CloseClassNew.TransformIntOutClose, converts the returned area
' into line and arc graphics, then keeps only the first closed loop found among the resulting
' curves. Both convert CAD lengths to Revit feet by dividing by 304.8 and CAD degree angles to
' radians.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CadLib
Imports GraphicsMathLib

Imports ComponentFunctionLib.FormworkFuncClass
Imports ComponentFunctionLib.ComponentFunction

Imports RevitCXLib
Imports RevitLibIxreVik.Geometry

Imports GeoFuncAddOn.AddOnMath

Imports Autodesk.Revit.ApplicationServices

Partial Public Class GeometryClass

    ''' <summary>
    ''' Returns an open CurveArray; the caller must supply at least two points in BoardPS, and every
    ''' Tkey other than -1 must exist in CadObj.BlockInfoDic or the dictionary lookup throws.
    ''' </summary>
    Public Shared Function CreateOutMidBoardCa(ByVal app As UIApplication, ByVal doc As Document, ByVal CadObj As GraphicsBlockDataClass, ByVal BoardPS As Collection, ByVal Indexs() As Integer, ByVal level As Level) As CurveArray
        Dim trans As New Transaction(doc, "Everything")
        Dim myGraphicsPath2 As New System.Drawing.Drawing2D.GraphicsPath
        Dim Clo As New CloseClassNew
        ' IsInt only controls argument order: when True the two graphics are swapped in the
        ' intersection calls, the fallback takes myps(0) instead of myps(1), and
        ' GetBoradPartGraphy gets False as its last argument.
        Dim IsInt As Boolean = Clo.IsInt(BoardPS)
        Dim sBoardWidth As Integer, eBoardWidth As Integer
        Dim myBlockInfo1 As New BlockInfo
        Dim sGraphic As CadLib.GraphicsBlock = Nothing, eGraphic As CadLib.GraphicsBlock = Nothing
        Dim SboardOuterRadius As Integer = 0
        Dim SIndex As Integer = 0
        Dim eblk As GraphicsBlock

        ' Both variables read the last vertex: Tkey is the block key for the segment ending at
        ' that vertex and index decides whether that segment gets a board width.
        Dim ceo As UserPointNew = BoardPS(BoardPS.Count), cso As UserPointNew = BoardPS(BoardPS.Count)
        SboardOuterRadius = ceo.Tkey
        SIndex = cso.index
        ' A Tkey of -1 means the segment has no CAD block, so it becomes a straight graphic
        ' between the last two vertices and is given no width.
        If SboardOuterRadius = -1 Then
            sGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
            sBoardWidth = 0
        Else
            sGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
            ' A polyline block is not reused as a whole; only the chord between the two vertices
            ' is kept, so the corner works on that single segment.
            If TypeOf sGraphic Is CadLib.PolyLineBlock Then
                sGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
            Else
                Dim scp As CadLib.PointDouble = DirectCast(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt
                Dim ecp As CadLib.PointDouble = DirectCast(BoardPS.Item(BoardPS.Count), UserPointNew).pt
                ' Any non-polyline block is cast to ArcBlock: centre and radius come from its
                ' bounding rectangle, and GetBegEndPtAngle trims the angles to the part between
                ' the two vertices.
                Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(sGraphic.DblMbr)
                Dim cr As Double = ComponentMath.GetRadiusByMbr(sGraphic.DblMbr)
                Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                LayerObjectClass.GetBegEndPtAngle(scp, ecp, DirectCast(sGraphic, CadLib.ArcBlock), startAngle, endAngle)
                sGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
            End If
            ' Only segments whose vertex index is listed in Indexs are offset; the others keep
            ' width 0 and stay on the vertex line.
            If Not IsContainfid(SIndex, Indexs) Then
                sBoardWidth = 0
            Else
                myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                ' The element type is block type divided by 10 and rounded by CInt, e.g. type 31
                ' gives 3; the width is halved and stored in an Integer, so a 150 width gives 75
                ' and a 75 width gives a rounded whole number.
                sBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
            End If
        End If

        ' The outgoing segment of this first corner is the one from vertex 1 to vertex 2, keyed by
        ' vertex 1, so this corner joins the last segment to the first.
        Dim ce1 As UserPointNew = BoardPS.Item(1), cs1 As UserPointNew = BoardPS.Item(1)
        SboardOuterRadius = ce1.Tkey
        SIndex = cs1.index
        If SboardOuterRadius = -1 Then
            eGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
            eBoardWidth = 0
        Else
            eGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
            If TypeOf eGraphic Is CadLib.PolyLineBlock Then
                eGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(1), UserPointNew).pt, DirectCast(BoardPS.Item(2), UserPointNew).pt)
            Else
                Dim scp As CadLib.PointDouble = DirectCast(BoardPS.Item(1), UserPointNew).pt
                Dim ecp As CadLib.PointDouble = DirectCast(BoardPS.Item(2), UserPointNew).pt
                Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(eGraphic.DblMbr)
                Dim cr As Double = ComponentMath.GetRadiusByMbr(eGraphic.DblMbr)
                Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                LayerObjectClass.GetBegEndPtAngle(scp, ecp, DirectCast(eGraphic, CadLib.ArcBlock), startAngle, endAngle)
                eGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
            End If
            If Not IsContainfid(SIndex, Indexs) Then
                eBoardWidth = 0
            Else
                myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                eBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
            End If
        End If

        Dim resPt As CadLib.PointDouble = Nothing
        eblk = Nothing
        ' resPt is the offset corner point where the closing segment meets the first segment; it
        ' seeds the first GetBoradPartGraphy call in the loop.
        If Not IsInt Then
            resPt = LayerObjectClass.GetTowGraphyIntOutPt(sGraphic, sBoardWidth, eGraphic, eBoardWidth, Nothing)
            ' If the offset graphics do not intersect, GetPs supplies candidate points and one of
            ' them is used as the corner instead.
            If ComponentMath.IsPtDblNothing(resPt) Then
                Dim myps() As CadLib.PointDouble = Nothing
                LayerObjectClass.GetPs(sGraphic, sBoardWidth, eGraphic, eBoardWidth, myps)
                resPt = myps(1)
            End If
        Else
            ' Same corner with the two graphics swapped; the fallback then takes the first
            ' candidate point rather than the second.
            resPt = LayerObjectClass.GetTowGraphyIntOutPt(eGraphic, eBoardWidth, sGraphic, sBoardWidth, Nothing)
            If ComponentMath.IsPtDblNothing(resPt) Then
                Dim myps() As CadLib.PointDouble = Nothing
                LayerObjectClass.GetPs(eGraphic, eBoardWidth, sGraphic, sBoardWidth, myps)
                resPt = myps(0)
            End If
        End If

        Dim bottomElevation As Double = 0.0
        ' All curves are placed in the plane of the level's elevation.
        bottomElevation = level.Elevation
        Dim TmpCurveArr As New CurveArray
        ' Iteration i handles the corner at vertex i, between segment i-1→i and segment i→i+1; the
        ' final iteration wraps around to segment 1→2, so a 4-point list gives corners at vertices
        ' 2, 3 and 4.
        For i As Integer = 2 To BoardPS.Count
            Dim PS() As PointDouble = Nothing
            Dim EArcShape As New ArcShape
            ' Vertex i+1 does not exist here, so the outgoing segment is taken from vertices 1 and
            ' 2, exactly as before the loop.
            If i = BoardPS.Count Then
                Dim ce As UserPointNew = BoardPS.Item(i), cs As UserPointNew = BoardPS.Item(i)
                SboardOuterRadius = ce.Tkey : SIndex = cs.index
                If SboardOuterRadius = -1 Then
                    sGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(BoardPS.Count - 1), UserPointNew).pt, _
                                                                CType(BoardPS.Item(BoardPS.Count), UserPointNew).pt)
                    sBoardWidth = 0
                Else
                    sGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
                    If TypeOf sGraphic Is CadLib.PolyLineBlock Then
                        sGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPointNew).pt, _
                                                                    CType(BoardPS.Item(i), UserPointNew).pt)
                    Else
                        Dim scp As CadLib.PointDouble = CType(BoardPS.Item(i - 1), UserPointNew).pt
                        Dim ecp As CadLib.PointDouble = CType(BoardPS.Item(i), UserPointNew).pt
                        Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(sGraphic.DblMbr)
                        Dim cr As Double = ComponentMath.GetRadiusByMbr(sGraphic.DblMbr)
                        Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                        LayerObjectClass.GetBegEndPtAngle(scp, ecp, DirectCast(sGraphic, CadLib.ArcBlock), startAngle, endAngle)
                        sGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
                    End If
                    If Not IsContainfid(SIndex, Indexs) Then
                        sBoardWidth = 0
                    Else
                        myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                        sBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
                    End If
                End If

                Dim cef As UserPointNew = BoardPS.Item(1), csf As UserPointNew = BoardPS.Item(1)
                SboardOuterRadius = cef.Tkey : SIndex = csf.index
                If SboardOuterRadius = -1 Then
                    eGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPointNew).pt, CType(BoardPS.Item(2), UserPointNew).pt)
                    eBoardWidth = 0
                Else
                    eGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
                    If TypeOf eGraphic Is CadLib.PolyLineBlock Then
                        eGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(1), UserPointNew).pt, CType(BoardPS.Item(2), UserPointNew).pt)
                    Else
                        Dim scp As CadLib.PointDouble = CType(BoardPS.Item(1), UserPointNew).pt, ecp As CadLib.PointDouble = CType(BoardPS.Item(2), UserPointNew).pt
                        Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(eGraphic.DblMbr)
                        Dim cr As Double = ComponentMath.GetRadiusByMbr(eGraphic.DblMbr)
                        Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                        LayerObjectClass.GetBegEndPtAngle(scp, ecp, DirectCast(eGraphic, CadLib.ArcBlock), startAngle, endAngle)
                        eGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
                    End If
                    If Not IsContainfid(SIndex, Indexs) Then
                        eBoardWidth = 0
                    Else
                        myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                        eBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
                    End If
                End If
            Else
                Dim ce As UserPointNew = BoardPS.Item(i), cs As UserPointNew = BoardPS.Item(i)
                SboardOuterRadius = ce.Tkey : SIndex = cs.index
                If SboardOuterRadius = -1 Then
                    sGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPointNew).pt, _
                                                                CType(BoardPS.Item(i), UserPointNew).pt)
                    sBoardWidth = 0
                Else
                    sGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
                    If TypeOf sGraphic Is CadLib.PolyLineBlock Then
                        sGraphic = LayerObjectClass.ConstructGraphy(CType(BoardPS.Item(i - 1), UserPointNew).pt, CType(BoardPS.Item(i), UserPointNew).pt)
                    Else
                        Dim scp As CadLib.PointDouble = CType(BoardPS.Item(i - 1), UserPointNew).pt
                        Dim ecp As CadLib.PointDouble = CType(BoardPS.Item(i), UserPointNew).pt
                        Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(sGraphic.DblMbr)
                        Dim cr As Double = ComponentMath.GetRadiusByMbr(sGraphic.DblMbr)
                        Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                        LayerObjectClass.GetBegEndPtAngle(scp, ecp, DirectCast(sGraphic, CadLib.ArcBlock), startAngle, endAngle)
                        sGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
                    End If
                    If Not IsContainfid(SIndex, Indexs) Then
                        sBoardWidth = 0
                    Else
                        myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                        sBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
                    End If
                End If

                ' The outgoing segment's block and width come from vertex i+1, the far end of
                ' segment i→i+1.
                Dim cen As UserPointNew = BoardPS.Item(i + 1), csn As UserPointNew = BoardPS.Item(i + 1)
                SboardOuterRadius = cen.Tkey : SIndex = csn.index
                If SboardOuterRadius = -1 Then
                    eGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i), UserPointNew).pt, DirectCast(BoardPS.Item(i + 1), UserPointNew).pt)
                    eBoardWidth = 0
                Else
                    eGraphic = CadObj.BlockInfoDic(SboardOuterRadius).obj
                    If TypeOf eGraphic Is CadLib.PolyLineBlock Then
                        eGraphic = LayerObjectClass.ConstructGraphy(DirectCast(BoardPS.Item(i), UserPointNew).pt, DirectCast(BoardPS.Item(i + 1), UserPointNew).pt)
                    Else
                        Dim sp As CadLib.PointDouble = DirectCast(BoardPS.Item(i), UserPointNew).pt, ep As CadLib.PointDouble = DirectCast(BoardPS.Item(i + 1), UserPointNew).pt
                        Dim cp As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(eGraphic.DblMbr)
                        Dim cr As Double = ComponentMath.GetRadiusByMbr(eGraphic.DblMbr)
                        Dim AngSE As Double = ComponentMath.GetTowLinesAngle(sp, ep, cp)
                        Dim startAngle As Double = 0.0, endAngle As Double = 0.0
                        LayerObjectClass.GetBegEndPtAngle(sp, ep, DirectCast(eGraphic, CadLib.ArcBlock), startAngle, endAngle)
                        eGraphic = LayerObjectClass.ConstructGraphy(cp, cr, startAngle, endAngle)
                    End If
                    If Not IsContainfid(SIndex, Indexs) Then
                        eBoardWidth = 0
                    Else
                        myBlockInfo1 = CadObj.BlockInfoDic(SboardOuterRadius)
                        eBoardWidth = GetElemWidth(doc, CInt(myBlockInfo1.type / 10)) / 2
                    End If
                End If
            End If
            ' GetBoradPartGraphy receives the previous corner in resPt and returns the straight
            ' pieces in PS and any arc piece in EArcShape; the graphic order follows the same
            ' IsInt rule as the first corner.
            If Not IsInt Then
                GetBoradPartGraphy(resPt, sGraphic, sBoardWidth, eGraphic, eBoardWidth, PS, EArcShape, True)
            Else
                GetBoradPartGraphy(resPt, eGraphic, eBoardWidth, sGraphic, sBoardWidth, PS, EArcShape, False)
            End If
            If Not PS Is Nothing Then
                ' Only the first three points are used: three or more give the two segments
                ' PS(0)-PS(1) and PS(1)-PS(2), two points give one.
                If PS.Length > 2 Then
                    ' Segments no longer than GeometryMath.Precision2 are dropped so degenerate
                    ' zero-length lines are not passed to CreateLine.
                    If PointDoubleToXYZ(PS(0), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(1), bottomElevation)) > GeometryMath.Precision2 Then
                        TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(0), bottomElevation), PointDoubleToXYZ(PS(1), bottomElevation)))
                    End If
                    If PointDoubleToXYZ(PS(1), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(2), bottomElevation)) > GeometryMath.Precision2 Then
                        TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(1), bottomElevation), PointDoubleToXYZ(PS(2), bottomElevation)))
                    End If
                Else
                    If PointDoubleToXYZ(PS(0), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(1), bottomElevation)) > GeometryMath.Precision2 Then
                        TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(0), bottomElevation), PointDoubleToXYZ(PS(1), bottomElevation)))
                    End If
                End If
            End If
            ' The arc is added only if an origin was set, the angles run upward, and the sweep is
            ' over 0.01 degrees; e.g. 90 to 90.005 is skipped.
            If Not ComponentMath.IsPtDblNothing(EArcShape.OriginPt) AndAlso EArcShape.StartAngle < EArcShape.EndAngle AndAlso Abs(EArcShape.StartAngle - EArcShape.EndAngle) > 1 / 100 Then
                ' Radius is divided by 304.8 to go from millimetres to feet, and the degree angles
                ' are converted to radians; the arc lies in the XY plane.
                TmpCurveArr.Append(Arc.Create(PointDoubleToXYZ(EArcShape.OriginPt, bottomElevation), EArcShape.Radius / 304.8, _
                                        EArcShape.StartAngle / 180 * System.Math.PI, EArcShape.EndAngle / 180 * System.Math.PI, XYZ.BasisX, XYZ.BasisY))
            End If
        Next
        ' Curves are returned in the order they were produced, with no check that they form a
        ' closed loop.
        Return TmpCurveArr
    End Function

    ''' <summary>
    ''' 通过图块来创建实体
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="doc"></param>
    ''' <param name="CadObj"></param>
    ''' <param name="BoardPS"></param>
    ''' <param name="Indexs"></param>
    ''' <param name="level"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateOutMidBoard1Ca(ByVal app As UIApplication, ByVal doc As Document, ByVal CadObj As CadLib.CadCore, ByVal Clo As CloseClassNew, ByVal BoardPS As Collection, ByVal Indexs() As Integer, ByVal level As Level) As CurveArray
        ' Here the transaction is started before the area conversion and is committed and disposed
        ' once all curves are built.
        Dim trans As New Transaction(doc, "Everything")

        Dim bottomElevation As Double = 0.0
        bottomElevation = level.Elevation
        Dim TmpCurveArr As New CurveArray
        trans.Start()

        Dim retArea As Collection = Nothing

        ' BoardPS is passed as both the input and second argument, with True as the final flag;
        ' the closed area comes back in retArea, and Nothing leaves the curve list empty.
        Clo.TransformIntOutClose(BoardPS, BoardPS, retArea, True)

        If Not retArea Is Nothing Then
            Dim areaGraphy As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(retArea)
            If Not areaGraphy Is Nothing Then
                ' The area graphic is split into line and arc graphics; any other graphic type is
                ' ignored below.
                Dim lineGraphys() As CadLib.GraphicsBlock = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(areaGraphy)
                For Each obj As CadLib.GraphicsBlock In lineGraphys
                    If TypeOf obj Is CadLib.PolyLineBlock Then
                        Dim PS() As PointDouble = DirectCast(obj, PolyLineBlock).ps
                        If Not PS Is Nothing Then
                            ' As in CreateOutMidBoardCa, only the first three polyline points are
                            ' used, and segments no longer than Precision2 are skipped.
                            If PS.Length > 2 Then
                                If PointDoubleToXYZ(PS(0), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(1), bottomElevation)) > GeometryMath.Precision2 Then
                                    TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(0), bottomElevation), PointDoubleToXYZ(PS(1), bottomElevation)))
                                End If
                                If PointDoubleToXYZ(PS(1), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(2), bottomElevation)) > GeometryMath.Precision2 Then
                                    TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(1), bottomElevation), PointDoubleToXYZ(PS(2), bottomElevation)))
                                End If
                            Else
                                If PointDoubleToXYZ(PS(0), bottomElevation).DistanceTo(PointDoubleToXYZ(PS(1), bottomElevation)) > GeometryMath.Precision2 Then
                                    TmpCurveArr.Append(CreateLine(PointDoubleToXYZ(PS(0), bottomElevation), PointDoubleToXYZ(PS(1), bottomElevation)))
                                End If
                            End If
                        End If
                    ElseIf TypeOf obj Is CadLib.ArcBlock Then
                        Dim arcBlk As ArcBlock = obj
                        Dim startAngle As Double = 360.0, endAngle As Double = 360.0
                        ' The angles are mirrored and swapped so the arc still runs from low to
                        ' high: StartAng 30 and EndAng 90 become 270 and 330.
                        startAngle = 360.0 - arcBlk.EndAng : endAngle = 360.0 - arcBlk.StartAng
                        Dim originPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcBlk.DblMbr)
                        Dim radius As Double = ComponentMath.GetRadiusByMbr(arcBlk.DblMbr)
                        ' Centre and radius again come from the arc's bounding rectangle; the
                        ' radius is converted from millimetres to feet and the angles to radians.
                        TmpCurveArr.Append(Arc.Create(PointDoubleToXYZ(originPt, bottomElevation), radius / 304.8, startAngle / 180 * System.Math.PI, endAngle / 180 * System.Math.PI, XYZ.BasisX, XYZ.BasisY))
                    End If
                Next
            End If
        End If

        trans.Commit()
        trans.Dispose()

        Dim pts As CurveArray = TmpCurveArr
        ' GetCloseCurveArr groups the curves into closed loops; only the first loop is used.
        Dim retCArrs As CurveArrArray = GeometryMath.GetCloseCurveArr(pts, True)
        ' Nothing is returned when no loop forms or the first loop has fewer than three curves, so
        ' callers must handle Nothing.
        If retCArrs.Size = 0 OrElse retCArrs(0).Size < 3 Then
            Return Nothing
        End If
        pts = retCArrs(0)
        Dim retPts As New CurveArray
        For Each tmpc As Curve In pts
            ' The shift is level.Elevation - bottomElevation; since bottomElevation was set from
            ' the same level it is 0, so each curve is copied in place into the new array.
            Dim tmpc1 As Curve = tmpc.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - bottomElevation)))
            retPts.Append(tmpc1)
        Next
        Return retPts
    End Function

End Class
