' Lets the user trace a cutting outline of straight segments and three-point arcs, then splits the
' area objects near it and rebuilds them from the closed loops that result. LeftClick stores
' segments in lineObjs and arcs in ArcObjs. The state field switches between line and arc input,
' and ps holds arc points between clicks. MouseMove redraws these pieces and a preview. On right
' click, area objects found near the outline are broken back into lines and arcs and passed, with
' the new pieces, to one break helper. They are then deleted, and FGCreateJZMJ turns each closed
' loop into a new labelled area object.
Imports CadLib

Public Class FGJZMJClass
    Inherits SporadicClass

    Public Shared JZMJCNO As Integer = 703
    Public Shared JZMJFCNO As Integer = 704

    ''' <summary>
    ''' Area outlines go on RealJZMJCNO and their labels on RealJZMJFCNO; RightClick deletes each
    ''' found id from both layers.
    ''' </summary>
    Public RealJZMJCNO As Integer = GetRealCNO(JZMJCNO)
    Public RealJZMJFCNO As Integer = GetRealCNO(JZMJFCNO)

    ''' <summary>
    ''' Pieces committed by LeftClick since the last reset, in real coordinates; Nothing until the
    ''' first piece, then grown by one element per commit.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    Private ArcObjs() As ArcShape = Nothing

    ''' <summary>
    ''' 0 is straight-segment input; 1 is arc input, entered with the A key and left after the arc's
    ''' third click.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc points gathered in arc mode: two after the first click, three after the second, then
    ''' cleared.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' MouseMoveFlag enables previews after the first left click; MouseMoveArc marks that an arc
    ''' has its first two points, so MouseMove previews an arc instead of a line.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    Private MouseMoveArc As Boolean = False

    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If
        DeleteTempDrawing()
        InitLayer("建筑面积")
        InitLayer("临时图层")
        ' Both layers are shown so existing areas and their labels stay visible while the outline
        ' is drawn.
        ReDim CNOArry(1)
        CNOArry(0) = RealJZMJCNO
        CNOArry(1) = RealJZMJFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    ''' <summary>
    ''' Returns to fresh line input and clears the trace points; runs from Init and after every
    ''' commit, so the next click starts a new outline.
    ''' </summary>
    Private Sub SetInitState()
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        MouseMoveFlag = False
        MouseMoveArc = False
        state = 0
        CadObj.SetTool(ToolInfo.JDSQCZJGD, Nothing, True)
        CadObj.SetTipInfo(TipType.显示跟随, "", "")
        CadObj.SetCursor(CursorType.XCursor)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With fewer than two trace points there is no segment to cut with, so the command is
        ' cancelled through the Escape path of KeyPress.
        If CadObj.TraceReal.Length < 2 Then
            KeyPress(27)
            Exit Sub
        End If

        '放弃图元,打断已有的对象
        CadObj.NewStep()

        ' Candidates are found from the bounding rectangle of the trace, not from the outline's
        ' exact path.
        Dim mbr As New MBRVar
        Func.LayerObjectClass.GetMbrValue(CadObj.TraceReal, mbr)
        Dim objids() As Integer = Nothing
        Func.LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, RealJZMJCNO, objids)

        Dim breakobj As New Func.GirderBreakClass
        breakobj.CadObj = CadObj
        ' The helper gets the TCNO layer number, which is also the layer FGCreateJZMJ reads closed
        ' loops from.
        breakobj.fno = GetRealCNO(TCNO)

        If Not objids Is Nothing Then
            Dim graph As GraphicsBlock = Nothing
            For i As Integer = 0 To objids.Length - 1

                graph = CadObj.GetObjValue(RealJZMJCNO, objids(i))
                ' Each found area is split into its member pieces; the UnionBlock collection is
                ' 1-based, so j starts at 1.
                If TypeOf graph Is UnionBlock Then
                    For j = 1 To CType(graph, UnionBlock).data.Count
                        Dim lineclass As GraphicsBlock = CType(graph, UnionBlock).data(j)

                        If TypeOf lineclass Is PolyLineBlock Then
                            breakobj.DrawLine(CType(lineclass, PolyLineBlock).ps(0), CType(lineclass, PolyLineBlock).ps(1), 0)
                        Else
                            ' The arc angles are mirrored as 360 minus each and swapped, so
                            ' StartAng 30 and EndAng 90 are passed as 270 to 330, the same
                            ' convention GetArcLabPs uses.
                            breakobj.DrawArc(Func.ComponentMath.GetOriginPtByMbr(lineclass.DblMbr), _
                                             Func.ComponentMath.GetRadiusByMbr(lineclass.DblMbr), _
                                             360.0 - CType(lineclass, ArcBlock).EndAng, _
                                             360.0 - CType(lineclass, ArcBlock).StartAng, 0)
                        End If
                    Next
                End If

                ' The old area and its label are removed by the same id; the loops rebuilt below
                ' replace them.
                CadObj.DeleteObject(RealJZMJCNO, objids(i))
                CadObj.DeleteObject(RealJZMJFCNO, objids(i))
            Next
        End If
        '直线
        If Not lineObjs Is Nothing Then
            ' The user's new segments and arcs go to the same helper after the old boundaries, so
            ' both sets are combined.
            For i As Integer = 0 To lineObjs.Length - 1
                breakobj.DrawLine(lineObjs(i).Pt1, lineObjs(i).pt2, 0)
            Next
        End If
        '弧线
        If Not ArcObjs Is Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                breakobj.DrawArc(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, 0)
            Next
        End If


        ' Must run after all break calls and before SetInitState, which discards lineObjs and
        ' ArcObjs.
        FGCreateJZMJ()

        SetInitState()
        CadObj.Repaint(1)
    End Sub

    Private Sub FGCreateJZMJ()
        Dim fcno As Integer = GetRealCNO(TCNO)
        Dim objs() As Integer = Nothing
        CadObj.GetAllObjs(fcno, objs)
        Dim cClass As New Func.CloseClass
        Dim allclose() As Collection = Nothing

        cClass.CalPZCDParam(CadObj, fcno)
        cClass.GetAllClose(CadObj, fcno, allclose)
        ' With no closed loop nothing is added, and the areas deleted in RightClick stay deleted.
        If allclose Is Nothing OrElse allclose.Length = 0 Then
            CadObj.ClearSelected(True)

            Exit Sub
        End If

        ' Each loop becomes one area object of the currently selected type.
        For i As Integer = 0 To allclose.Length - 1
            ApendJZMJ(allclose(i), GetCurType())
        Next
        cClass = Nothing
        CadObj.Repaint(1)

    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Uses the wall line with id Fid and the line with the same id in layer fno. Returns the fno
    ''' line's endpoints. Sets angle to the direction from the point where a perpendicular through
    ''' the wall midpoint meets the fno line, back to that wall midpoint. If either line or its
    ''' points are missing, the outputs keep their passed-in values.
    ''' </summary>
    Private Sub GetLineLabAngle(ByVal fno As Integer, ByVal Fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double)
        Dim linep As New PointDouble
        Dim objLine As New PolyLineBlock
        CadObj.GetObjValue(objLine, Me.GetRealCNO(WallClass.QCNO), Fid)
        If Not objLine Is Nothing Then
            If objLine.ps Is Nothing Then Exit Sub
            linep.X = (objLine.ps(0).X + objLine.ps(1).X) / 2
            linep.Y = (objLine.ps(0).Y + objLine.ps(1).Y) / 2

            Dim angle1 As Double = Func.ComponentMath.GetLineAngle(objLine.ps(0), objLine.ps(1))
            Dim linep2 As New PointDouble
            Dim objLine2 As New PolyLineBlock

            CadObj.GetObjValue(objLine2, fno, Fid)
            If Not objLine2 Is Nothing Then
                If objLine2.ps Is Nothing Then Exit Sub
                linep2.X = (objLine2.ps(0).X + objLine2.ps(1).X) / 2
                linep2.Y = (objLine2.ps(0).Y + objLine2.ps(1).Y) / 2
                pt1 = objLine2.ps(0)
                pt2 = objLine2.ps(1)

                Dim extp As New PointDouble
                ' The 1000-unit extension only supplies a second point on the perpendicular so the
                ' crossing can be computed line to line.
                extp = Func.ComponentMath.GetExtendPt(linep, angle1 + 90, 1000)
                extp = Func.ComponentMath.GetTowLineIntersecPt(extp, linep, pt1, pt2)
                angle = Func.ComponentMath.GetLineAngle(extp, linep)
            End If
        End If
    End Sub
    Private Sub GetArcLabPs(ByVal fno As Integer, ByVal fid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double)
        Dim objArc As New ArcBlock
        GetArcObj(objArc, fno, fid)
        Dim jj As Integer
        ' Mid angle of the mirrored start and end angles: StartAng 30 and EndAng 90 give (330 +
        ' 270) / 2 = 300, which locates the arc's middle point resultpt.
        Dim angle1 As Double = (360.0 - objArc.StartAng + (360.0 - objArc.EndAng)) / 2
        Dim resultpt As PointDouble = Func.ComponentMath.GetExtendPt(Func.ComponentMath.GetOriginPtByMbr(objArc.DblMbr), angle1, Func.ComponentMath.GetRadiusByMbr(objArc.DblMbr))
        jj = 0
        Dim rd As Double = Func.ComponentMath.GetRadiusByMbr(objArc.DblMbr)

        ' objArc is overwritten with the related wall-layer arc, so the radius compared below and
        ' the centre used for the angle both come from that arc.
        GetArcObj(objArc, Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO), fid)
        Dim q As Double = Func.ComponentMath.GetRadiusByMbr(objArc.DblMbr)
        ' jj picks the offset side: -1 when the fno arc's radius is larger than the wall arc's
        ' radius, otherwise 1.
        If rd > q Then
            jj = -1
        Else
            jj = 1
        End If

        ' Before rotation the baseline is 200 long, centred horizontally on resultpt and shifted
        ' 200 * cos 30° ≈ 173.2 up for jj = 1 or down for jj = -1.
        pt1.X = resultpt.X - 100
        pt1.Y = resultpt.Y + 200 * Math.Cos(Math.PI / 6) * jj
        pt2.X = resultpt.X + 100
        pt2.Y = resultpt.Y + 200 * Math.Cos(Math.PI / 6) * jj
        ' Both points are then turned about resultpt by the direction toward the wall arc's centre
        ' minus 270 degrees.
        angle = Func.ComponentMath.GetLineAngle(resultpt, Func.ComponentMath.GetOriginPtByMbr(objArc.DblMbr)) - 270
        Func.ComponentMath.RotatePoint(pt1, angle, resultpt)
        Func.ComponentMath.RotatePoint(pt2, angle, resultpt)
    End Sub

    Public Sub ApendJZMJ(ByVal colps As Microsoft.VisualBasic.Collection, ByVal type As Integer)
        Dim objUnion As UnionBlock = Nothing
        Func.LayerObjectClass.PsTransToUnion(CadObj, colps, objUnion)

        Dim gr As New GraphyRec
        ' The record takes the next project id, and its caption and pen code come from the type;
        ' the same record gr is used for the outline and its label.
        gr.status = Func.LayParamClass.ApendLayParam()
        gr.fid = ProjFid.NextVal()
        gr.type = type
        gr.caption = Func.DBOperationClass.GetNameByType(gr.type)
        Dim pencode As Integer = Func.DBOperationClass.GetLayPenCode(gr.type)

        objUnion.PenCode = pencode
        Me.AddGraphy(objUnion, RealJZMJCNO, gr)

        Dim pt As PointDouble = GetLabLoction(objUnion)
        AddFont(RealJZMJFCNO, gr, CadObj, pt, pt, pencode)
    End Sub

    Private Function IsSameJZMJArea(ByVal unionObjs() As UnionBlock, ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock) As Boolean
        Dim num As Integer = 0
        If lineObjs IsNot Nothing Then
            num = lineObjs.Length
        End If
        If ArcObjs IsNot Nothing Then
            num = num + ArcObjs.Length
        End If
        For i As Integer = 0 To unionObjs.Length - 1
            Dim p As UnionBlock = unionObjs(i)
            If p Is Nothing Then Continue For
            If p.data.Count = num Then
                For j = 1 To p.data.Count
                    Dim lineclass As GraphicsBlock = p.data(j)
                    If TypeOf lineclass Is PolyLineBlock Then
                        If lineObjs Is Nothing Then Exit For
                    End If
                Next

            End If
        Next
    End Function

    ''' <summary>
    ''' The trace already holds the clicked point, so each click commits the piece formed by the
    ''' last two trace points.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        MouseMoveFlag = True
        '直线
        If state = 0 Then
            CadObj.SetTipInfo(TipType.极点图元, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
            ' The first click of an outline only starts it.
            If CadObj.TraceReal.Length = 1 Then Exit Sub
            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ' Grows the array by one: length 2 becomes upper bound 2, so length 3.
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        Else
            If CadObj.TraceReal.Length = 1 Then Exit Sub
            CadObj.SetTipInfo(TipType.极点图元, "", "")
            '弧形
            If ps Is Nothing Then
                ' The arc's first point is the previous trace point, so it continues the outline
                ' from where the last piece ended.
                ReDim ps(1)
                ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                MouseMoveArc = True
            Else
                ReDim Preserve ps(2)
                ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                ' Arc mode ends at the third point even when no circle fits; in that case the
                ' points are dropped and no arc is added.
                state = 0
                MouseMoveArc = False
                Dim originPt As New PointDouble, startangle As Double = 0, endangle As Double = 0, radius As Double = 0
                If Func.ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), originPt, radius, startangle, endangle) = False Then ps = Nothing : Exit Sub
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1).OriginPt = originPt
                ArcObjs(ArcObjs.Length - 1).Radius = radius
                ArcObjs(ArcObjs.Length - 1).StartAngle = startangle
                ArcObjs(ArcObjs.Length - 1).EndAngle = endangle
                ps = Nothing
            End If
        End If
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Exit Sub
        '直线
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim rpt As New PointDouble
                rpt = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim rpt2 As New PointDouble
                rpt2 = CadObj.RealToSrc(lineObjs(i).pt2)

                Func.ComponentMath.DrawLine(rpt, rpt2, CadObj, False)
            Next
        End If
        '弧形
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim rpt As New PointDouble
                rpt = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius is the distance from the screen centre to the screen image of
                ' the arc's start point, so the real radius scales with the view.
                Dim ept As PointDouble = Func.ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ept = CadObj.RealToSrc(ept)

                Dim scradius As Double = Func.ComponentMath.CalcDistance(ept, rpt)
                Dim Sp As Double = 0
                Dim Dp As Double = 0
                Func.ComponentMath.DrawArc(rpt, scradius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If


        ' The arc preview passes through the third- and second-to-last trace points and the
        ' cursor; otherwise a line runs from the last trace point to the cursor.
        If state = 1 And MouseMoveArc = True Then
            Dim origin As New PointDouble, Radius As Double = 0, Sp As Double = 0, Dp As Double = 0

            If CadObj.TraceReal.Length < 3 Then Exit Sub
            If Func.ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), origin, Radius, Sp, Dp) = False Then Exit Sub
            Dim identypt As New PointDouble
            ' A point one radius left of the centre gives the radius in screen units after
            ' conversion.
            identypt.X = origin.X - Radius
            identypt.Y = origin.Y
            origin = CadObj.RealToSrc(origin)
            identypt = CadObj.RealToSrc(identypt)
            Dim screaddius As Double = Func.ComponentMath.CalcDistance(identypt, origin)
            Func.ComponentMath.DrawArc(origin, screaddius, Sp, Dp, CadObj, False)
        Else
            '多段线
            Dim firstpt As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim mpt As New PointDouble(p.X, p.Y)
            Func.ComponentMath.DrawLine(firstpt, mpt, CadObj, False)
        End If
    End Sub
    ''' <summary>
    ''' Key codes are ASCII: 27 (Escape) cancels, 97/65 (a/A) enters arc mode, and 117/85 (u/U)
    ''' removes trace points.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = 27 Then
            ResetState()
            Exit Sub
        End If
        If key = 97 Or key = 65 Then
            state = 1
        ElseIf key = 117 Or key = 85 Then
            If CadObj.TraceReal Is Nothing Then Exit Sub
            If CadObj.TraceReal.Length > 2 Then
                Dim pt() As PointDouble = CadObj.TraceReal
                ' Keeps all but the last two trace points, so five points become three (indices 0
                ' to 2); lineObjs and ArcObjs are not changed here.
                ReDim CadObj.TraceReal(pt.Length - 3)

                For i As Integer = 0 To pt.Length - 3
                    CadObj.TraceReal(i) = pt(i)
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears temporary graphics and state when the command is left, then repaints.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
End Class
