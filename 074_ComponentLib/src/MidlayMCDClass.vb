''' <summary>
''' Places door, window, opening and bay-window components on walls picked in the CAD view. A left
''' click adds objects from the four wall layers to the selection. A right click walks the filtered
''' selection and, for each wall object, calls SetDoorPS for a polyline or SetDoorArc otherwise;
''' these pick a builder from the ComboClass text, and the builder fills a point array.
''' Straight-wall builders lay the points out axis-aligned around the wall midpoint and then rotate
''' them onto the wall, while arc builders place points on concentric arcs about the arc centre.
''' Sizes come from the integer array GetMapInfoById returns for the current type and from the
''' thickness GetWallPlyByFid returns; RightClick checks the array length and hands it to the
''' matching Apend method. CNOArry is shared scratch for layer lists, and SetInitState re-arms the
''' wall selection tool after each insert.
''' </summary>
Public Class MidLayMCDClass
    Inherits DoorClass
    ''' <summary>
    ''' Side multiplier handed to the door, arc-door and straight bay-window builders. It scales
    ''' every offset taken perpendicular to the wall, so -1 would mirror those shapes onto the other
    ''' side. No code in this class assigns it after this initial 1.
    ''' </summary>
    Private flag As Integer = 1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Entering the mode needs a current component row. It shows the component layers first and
    ''' only then arms the wall-selection tool.
    ''' </summary>
    Public Overrides Sub Init()
        ' Without a current row there is nothing to place, so the user is asked to add a component
        ' and KeyPress(0) resets the state before leaving.
        If IsCurRow() = False Then
            MsgBox("请先添加构件！")
            KeyPress(0)
            Return
        End If
        InitLayer("门窗洞")
        ' CNOArry is reused as a layer list. Here it briefly holds the three layers to make
        ' visible, and SetInitState overwrites it with the wall layers, so the visibility call has
        ' to come before SetInitState.
        ReDim CNOArry(2)
        CNOArry(0) = RealMCNO
        CNOArry(1) = RealMCNO1
        CNOArry(2) = RealMFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub Leave()
        'leave current Class
        ClearState()
        ' Repaints after ClearState so the view no longer shows this mode's state.
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Every key code takes the same path into ResetState. Init and RightClick call this with 0
    ''' purely as a reset.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        '相应键盘按下事件,参数key为Ascaill码
        ResetState()
    End Sub
    ''' <summary>
    ''' Commits the insert. For each selected wall object it builds the outline points of the
    ''' component named in ComboClass and appends that component. With no selection it falls back to
    ''' KeyPress(0).
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '是否为null，null代表没有选中墙 没有实体
        Dim index As Integer
        Dim Obj As CadLib.GraphicsBlock
        ' Both Nothing and an empty selection count as "no wall selected" and go to the reset
        ' branch.
        If CadObj.SelectFid Is Nothing = False AndAlso CadObj.SelectFid.Length <> 0 Then

            Dim fidArr() As Integer = Nothing
            ' The loop runs over the filtered fidArr, not over the raw SelectFid.
            FilterFid(CadObj.SelectFid, fidArr)

            ' NewStep is called once before the loop, so all components appended in one right
            ' click follow a single step.
            CadObj.NewStep()
            For index = 0 To fidArr.Length - 1
                ' Each fid is looked up on the real wall layer. Fids with no object there return
                ' Nothing and are skipped.
                Obj = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), fidArr(index))
                If Obj Is Nothing = True Then
                    Continue For
                End If
                ' A polyline is treated as a straight wall. Anything else is cast to ArcBlock in
                ' the else branch, so a non-polyline object that is not an ArcBlock would throw
                ' there.
                If TypeOf Obj Is CadLib.PolyLineBlock Then
                    Dim ps() As CadLib.PointDouble = Nothing
                    SetDoorPS(GetRealCNO(WallClass.QCNO), fidArr(index), ps)
                    Select Case g_ProperParam.ComboClass.Text
                        Case "门"
                            ' A Nothing array means the builder gave up early (no type, no map
                            ' info, or thickness -1). That ends the loop for every remaining wall.
                            ' A too-short array instead returns from the whole method and skips
                            ' SetInitState and the repaint for this wall.
                            If ps Is Nothing = True Then Exit For
                            If ps.Length < 3 Then Return
                            ' GetMps yields 3 points for widths below 1500 and 5 points otherwise,
                            ' so the length selects the single-leaf ApendM or the ApendM1 variant.
                            If ps.Length = 3 Then
                                ApendM(GetCurType(), ps)
                            Else
                                ApendM1(GetCurType(), ps)
                            End If
                        Case "窗", "洞"
                            If ps Is Nothing = True Then Exit For
                            ' GetCps and GetDps each fill ten points (ps(0) to ps(9)), so anything
                            ' shorter is rejected.
                            If ps.Length < 10 Then Return
                            ApendCD(GetCurType(), ps)
                        Case "飘窗"
                            If ps Is Nothing = True Then Exit For
                            ' Both straight bay-window builders fill 14 points. ApendPc also
                            ' receives the wall layer, fid and flag.
                            If ps.Length < 14 Then Return
                            ApendPc(GetCurType(), GetRealCNO(WallClass.QCNO), fidArr(index), flag, ps)
                    End Select
                Else
                    ' Arc wall: the points come from SetDoorArc, and the arc centre and radius are
                    ' rebuilt here for the Apend call.
                    Dim ps() As CadLib.PointDouble = Nothing
                    SetDoorArc(GetRealCNO(WallClass.QCNO), fidArr(index), ps)
                    Dim Arc As ArcShape

                    ' Centre and radius are derived from the object's bounding rectangle, the same
                    ' way SetDoorArc does it.
                    Arc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
                    Arc.Radius = Func.ComponentMath.GetRadiusByMbr(Obj.DblMbr)
                    ' The angles are flipped as 360 minus the block angle, with start and end
                    ' swapped to keep StartAngle below EndAngle. For example, StartAng 30 and
                    ' EndAng 90 become StartAngle 270 and EndAngle 330.
                    Arc.StartAngle = 360 - CType(Obj, CadLib.ArcBlock).EndAng
                    Arc.EndAngle = 360 - CType(Obj, CadLib.ArcBlock).StartAng
                    Select Case g_ProperParam.ComboClass.Text
                        Case "门"
                            If ps Is Nothing = True Then Exit For
                            If ps.Length < 3 Then Return
                            If ps.Length = 3 Then
                                ApendArcM(Arc.OriginPt, Arc.Radius, GetCurType(), ps)
                            Else
                                ApendArcM1(Arc.OriginPt, Arc.Radius, GetCurType(), ps)
                            End If

                        Case "窗", "洞"
                            If ps Is Nothing = True Then Exit For
                            ' Arc window and opening builders fill four rings of two points each,
                            ' giving 8 points rather than the straight wall's 10.
                            If ps.Length < 8 Then Return
                            ApendArcCD(Arc.OriginPt, Arc.Radius, GetCurType(), ps)
                        Case "飘窗"
                            If ps Is Nothing = True Then Exit For
                            ' Both arc bay-window builders fill 14 points.
                            If ps.Length < 14 Then Return
                            ApendArcPC(Arc.OriginPt, Arc.Radius, GetCurType(), ps)
                    End Select
                End If
                ' This runs inside the loop after each wall, so the tool is re-armed and the
                ' selection cleared once per placed component.
                SetInitState()
                CadObj.Repaint(1)
            Next
        Else
            ' Nothing selected: reset as if a key had been pressed.
            KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        ' Refreshes SelectFid from the click. An empty result returns without changing the
        ' selection.
        CadObj.GetSelectedObj()
        If (CadObj.SelectFid Is Nothing = False) Then
            If CadObj.SelectFid.Length = 0 Then
                Return
            End If

            ' Same four wall layers as SetInitState. They tell AddSelectObj which layers the
            ' SelectFid entries may come from.
            ReDim CNOArry(3)
            CNOArry(0) = GetRealCNO(WallClass.QCNO)
            CNOArry(1) = GetRealCNO(WallClass.QCNO1)
            CNOArry(2) = GetRealCNO(WallClass.QCNO2)
            CNOArry(3) = GetRealCNO(WallClass.QFCNO)
            Dim fidArr() As Integer = Nothing
            FilterFid(CadObj.SelectFid, fidArr)
            AddSelectObj(CNOArry, CadObj.SelectFid, True)
        End If
    End Sub
    ''' <summary>
    ''' Straight-wall path. It uses vertices 0 and 1 of the polyline as the wall line and their
    ''' midpoint as the insertion point, then calls the builder for the ComboClass text. Later
    ''' vertices are never read.
    ''' </summary>
    Private Sub SetDoorPS(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        ' The object is cast to PolyLineBlock without a check. RightClick only calls this after
        ' its own TypeOf test.
        Dim Obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim ptb, pte, pt As CadLib.PointDouble
        ptb = CType(Obj, CadLib.PolyLineBlock).ps(0)
        pte = CType(Obj, CadLib.PolyLineBlock).ps(1)
        ' Midpoint example: ptb (0,0) and pte (4000,0) give pt (2000,0). This point is also the
        ' pivot for the later rotation.
        pt.X = (ptb.X + pte.X) / 2
        pt.Y = (ptb.Y + pte.Y) / 2

        Select Case g_ProperParam.ComboClass.Text
            Case "门"
                GetMps(pt, ptb, pte, 1, ps)
            Case "窗"
                GetCps(pt, ptb, pte, fno, fid, ps)
            Case "洞"
                GetDps(pt, ptb, pte, fno, fid, ps)
            Case "飘窗"
                ' For a bay window, column 4 of the current component row picks the builder: 46
                ' selects GetPCpsByAngle and any other value selects GetPCpsT. A non-numeric cell
                ' makes CInt throw.
                If CInt(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value) = 46 Then
                    GetPCpsByAngle(pt, ptb, pte, fno, fid, flag, ps)
                Else
                    GetPCpsT(pt, ptb, pte, fno, fid, flag, ps)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Arc-wall path. The insertion point is the point on the arc at the mid-angle of the converted
    ''' span, and that point plus the ArcShape drive the arc builders.
    ''' </summary>
    Private Sub SetDoorArc(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        Dim Obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim pt As CadLib.PointDouble
        Dim Arc As ArcShape
        Arc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
        Arc.Radius = Func.ComponentMath.GetRadiusByMbr(Obj.DblMbr)
        ' Uses the same 360-minus conversion with start and end swapped as RightClick, so both
        ' places agree on the span.
        Arc.StartAngle = 360 - CType(Obj, CadLib.ArcBlock).EndAng
        Arc.EndAngle = 360 - CType(Obj, CadLib.ArcBlock).StartAng
        ' Example: StartAngle 270 and EndAngle 330 give a mid-angle of 300, so pt lies at the arc
        ' radius from the centre in the 300 direction.
        pt = Func.ComponentMath.GetExtendPt(Arc.OriginPt, (Arc.StartAngle + Arc.EndAngle) / 2, Arc.Radius)
        Select Case g_ProperParam.ComboClass.Text
            Case "门"
                ' Among the arc builders only the door one takes flag.
                GetArcMPs(pt, Arc, flag, ps)
            Case "窗"
                GetArcCPs(pt, Arc, fno, fid, ps)
            Case "洞"
                GetArcDps(pt, Arc, fno, fid, ps)
            Case "飘窗"
                If CInt(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value) = 46 Then
                    GetArcPCps(pt, Arc, fno, fid, ps)
                Else
                    GetArcPCpsT(pt, Arc, fno, fid, ps)
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Straight-wall door. The shape is built axis-aligned around pt, with the width from spare(0)
    ''' of the current type's map info, and then rotated onto the wall. Returning early leaves ps as
    ''' the caller passed it, which is Nothing from SetDoorPS.
    ''' </summary>
    Private Sub GetMps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal flag As Integer, ByRef ps() As CadLib.PointDouble)

        If GetCurType() = -1 Then
            Return
        End If
        Dim lineAng As Double
        Dim sngLen As Integer
        Dim spare() As Integer = Nothing

        ' GetPubId maps the current type to the id whose map info supplies spare. A Nothing result
        ' ends the build.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        ' Below 1500 the door has three points: the two ends on the wall line and a third point
        ' offset perpendicular at the ps(0) end by sngLen times flag. Example: sngLen 900, pt
        ' (0,0), flag 1 gives (450,0), (-450,0) and (450,900) before rotation.
        If sngLen < 1500 Then
            ReDim ps(2)
            ps(0).X = pt.X + sngLen / 2
            ps(0).Y = pt.Y
            ps(1).X = pt.X - sngLen / 2
            ps(1).Y = pt.Y
            ps(2).X = pt.X + sngLen / 2
            ps(2).Y = pt.Y + sngLen * flag
        Else
            ReDim ps(4)
            Dim k As Double
            k = sngLen / 2
            ps(2) = pt
            ps(1).X = pt.X - k
            ps(1).Y = pt.Y
            ' The two extra points leave the ends at 45 and 135 degrees, both scaled by flag.
            ' Together with ps(1), ps(2) and ps(3) they form a five-point sequence.
            ps(0) = Func.ComponentMath.GetExtendPt(ps(1), 45 * flag, k)

            ps(3).X = ps(1).X + sngLen
            ps(3).Y = pt.Y
            ps(4) = Func.ComponentMath.GetExtendPt(ps(3), 135 * flag, k)
        End If

        ' The angle runs from linept2 to linept1. The loop depends on RotatePoint updating each
        ' ps(i) about pt, which turns the local layout onto the wall.
        lineAng = Func.ComponentMath.GetLineAngle(linept2, linept1)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), lineAng, pt)
        Next
    End Sub
    ''' <summary>
    ''' Arc-wall door. The width is converted to an angle LenAng for the arc radius, and the door
    ''' span is taken either backward (ang-LenAng to ang) or forward (ang to ang+LenAng) from the
    ''' insertion direction ang. The points are already in world coordinates, so no rotation
    ''' follows.
    ''' </summary>
    Private Sub GetArcMPs(ByVal pt As CadLib.PointDouble, ByVal arc As ArcShape, ByVal flag As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim sngLen As Integer
        Dim LenAng As Double
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)

        If sngLen < 1500 Then
            Dim sngLenAng As Double
            LenAng = Func.ComponentMath.GetArcAngleByLength(arc.Radius, sngLen)
            Dim ptArr(1) As CadLib.PointDouble
            Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, ptArr)
            ' This angle, at the centre, between the arc's start point and pt is compared with
            ' half of the arc span to choose which side of pt the door occupies.
            sngLenAng = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, arc.OriginPt)
            Dim sngAngle As Double
            Dim ang As Double
            Dim dblLen As Double
            sngAngle = arc.EndAngle - arc.StartAngle
            ang = Func.ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ReDim ps(2)
            If sngLenAng > sngAngle / 2 Then
                Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, ang - LenAng, ang, ptArr)
                ps(0) = ptArr(0)
                ps(1) = ptArr(1)
                dblLen = Func.ComponentMath.CalcDistance(ptArr(0), ptArr(1))
                ' The third point sits one chord length away from ptArr(0), along the direction
                ' ang-LenAng and scaled by flag. It mirrors the perpendicular leaf of the straight
                ' three-point door.
                ps(2) = Func.ComponentMath.GetExtendPt(ptArr(0), ang - LenAng, flag * dblLen)
            Else
                Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, ang, ang + LenAng, ptArr)
                ps(0) = ptArr(0)
                ps(1) = ptArr(1)
                dblLen = Func.ComponentMath.CalcDistance(ptArr(0), ptArr(1))
                ps(2) = Func.ComponentMath.GetExtendPt(ptArr(0), ang, flag * dblLen)
            End If
        Else
            Dim sngLenAng As Double
            Dim ang As Double
            Dim dblLen As Double
            LenAng = Func.ComponentMath.GetArcAngleByLength(arc.Radius, sngLen)
            Dim ptArr(1) As CadLib.PointDouble
            Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, ptArr)
            sngLenAng = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, arc.OriginPt)
            Dim sngAngle As Double
            sngAngle = arc.EndAngle - arc.StartAngle
            ang = Func.ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ' Five-point arc door: ps(1) and ps(3) are the span ends, and ps(2) is on the arc at
            ' the mid-angle of the span.
            ReDim ps(4)
            If sngLenAng > sngAngle / 2 Then
                Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, ang - LenAng, ang, ptArr)
                ps(1) = ptArr(0)
                ps(3) = ptArr(1)
                ps(2) = Func.ComponentMath.GetExtendPt(arc.OriginPt, (ang - LenAng + ang) / 2, arc.Radius)
                dblLen = Func.ComponentMath.CalcDistance(ps(2), ps(1))
                ' ps(0) and ps(4) lie at the ps(1)-to-ps(2) distance from each end, turned 45
                ' degrees times flag away from the line toward ps(2), in opposite senses.
                ps(0) = Func.ComponentMath.GetExtendPt(ps(1), Func.ComponentMath.GetLineAngle(ps(2), ps(1)) - (45 * flag), dblLen)
                ps(4) = Func.ComponentMath.GetExtendPt(ps(3), Func.ComponentMath.GetLineAngle(ps(2), ps(3)) + (45 * flag), dblLen)
            Else
                Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, ang, ang + LenAng, ptArr)
                ps(1) = ptArr(0)
                ps(3) = ptArr(1)
                ps(2) = Func.ComponentMath.GetExtendPt(arc.OriginPt, (ang + LenAng + ang) / 2, arc.Radius)
                dblLen = Func.ComponentMath.CalcDistance(ps(2), ps(1))
                ps(0) = Func.ComponentMath.GetExtendPt(ps(1), Func.ComponentMath.GetLineAngle(ps(2), ps(1)) - (45 * flag), dblLen)
                ps(4) = Func.ComponentMath.GetExtendPt(ps(3), Func.ComponentMath.GetLineAngle(ps(2), ps(3)) + (45 * flag), dblLen)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Straight-wall window: ten points laid out as five lines of length sngLen parallel to the
    ''' wall, across the wall thickness, then rotated onto the wall about pt.
    ''' </summary>
    Private Sub GetCps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)

        If GetCurType() = -1 Then
            Return
        End If
        Dim lineAng As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        ' GetWallPlyByFid returns -1 when it has no thickness, and that leaves ps Nothing.
        sngPly = GetWallPlyByFid(fno, fid)
        If sngPly = -1 Then
            Return
        End If
        ' Halving into an Integer rounds to even, so a thickness of 245 gives 122.
        sngPly = sngPly / 2
        ' Example: thickness 240, sngLen 1500, pt (0,0) gives sngPly 120. The rows are y=-120 for
        ' ps(0)/ps(1), -60 for ps(2)/ps(3), 60 for ps(4)/ps(5), 120 for ps(6)/ps(7) and 0 for
        ' ps(8)/ps(9), each running from x=-750 to x=750.
        ReDim ps(9)
        ps(0).X = pt.X - sngLen / 2
        ps(0).Y = pt.Y - sngPly
        ps(1).X = pt.X + sngLen / 2
        ps(1).Y = pt.Y - sngPly
        ps(2).X = ps(0).X
        ' CInt rounds the quarter-thickness offset to a whole number, so the inner rows stay
        ' integral even when sngPly is odd.
        ps(2).Y = pt.Y - CInt(sngPly / 2)
        ps(3).X = ps(1).X
        ps(3).Y = ps(2).Y
        ps(4).X = ps(0).X
        ps(4).Y = pt.Y + CInt(sngPly / 2)
        ps(5).X = ps(1).X
        ps(5).Y = ps(4).Y
        ps(6).X = ps(0).X
        ps(6).Y = pt.Y + sngPly
        ps(7).X = ps(1).X
        ps(7).Y = ps(6).Y
        ps(8).X = pt.X - sngLen / 2
        ps(8).Y = pt.Y
        ps(9).X = pt.X + sngLen / 2
        ps(9).Y = pt.Y

        lineAng = Func.ComponentMath.GetLineAngle(linept2, linept1)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), lineAng, pt)
        Next

    End Sub

    ''' <summary>
    ''' Arc-wall window: eight points on four arcs concentric with the wall, at radius plus and
    ''' minus sngPly and plus and minus half of sngPly. Each arc contributes the two ends of the
    ''' span that sngLen subtends at the wall radius.
    ''' </summary>
    Private Sub GetArcCPs(ByVal pt As CadLib.PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim sngWid As Double
        Dim sngLenAng As Double
        Dim sngAngle As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim ptArr() As CadLib.PointDouble
        Dim ang As Double
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return
        sngLen = spare(0)
        ' Halves the thickness directly with no -1 check. For thickness 240 the rings sit at R+60,
        ' R+120, R-60 and R-120.
        sngPly = GetWallPlyByFid(fno, fid) / 2
        ' The angular span is computed once at the wall radius and reused for every ring, so the
        ' span is the same angle on the inner and outer rings.
        sngLenAng = Func.ComponentMath.GetArcAngleByLength(Arc.Radius, sngLen)
        ReDim ptArr(1)
        Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, ptArr)
        sngWid = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, Arc.OriginPt)
        sngAngle = Arc.EndAngle - Arc.StartAngle
        ang = Func.ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(7)
        ' Same side test as the arc door: the start-to-pt angle is compared with half the span to
        ' choose between a span ending at ang and one starting at ang.
        If sngWid > sngAngle / 2 Then
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(sngPly / 2), ang - sngLenAng, ang, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(sngPly / 2), ang - sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang - sngLenAng, ang, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
        Else
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(sngPly / 2), ang, ang + sngLenAng, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang + sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(sngPly / 2), ang + sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang + sngLenAng, ang, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
        End If
    End Sub

    ''' <summary>
    ''' Straight-wall opening: the same ten-point layout and rotation as GetCps, also with a -1
    ''' thickness check.
    ''' </summary>
    Private Sub GetDps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)

        If GetCurType() = -1 Then
            Return
        End If
        Dim lineAng As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        sngPly = GetWallPlyByFid(fno, fid)
        If sngPly = -1 Then
            Return
        End If
        sngPly = sngPly / 2
        ReDim ps(9)
        ps(0).X = pt.X - sngLen / 2
        ps(0).Y = pt.Y - sngPly
        ps(1).X = pt.X + sngLen / 2
        ps(1).Y = pt.Y - sngPly
        ps(2).X = ps(0).X
        ps(2).Y = pt.Y - CInt(sngPly / 2)
        ps(3).X = ps(1).X
        ps(3).Y = ps(2).Y
        ps(4).X = ps(0).X
        ps(4).Y = pt.Y + CInt(sngPly / 2)
        ps(5).X = ps(1).X
        ps(5).Y = ps(4).Y
        ps(6).X = ps(0).X
        ps(6).Y = pt.Y + sngPly
        ps(7).X = ps(1).X
        ps(7).Y = ps(6).Y
        ps(8).X = pt.X - sngLen / 2
        ps(8).Y = pt.Y
        ps(9).X = pt.X + sngLen / 2
        ps(9).Y = pt.Y

        lineAng = Func.ComponentMath.GetLineAngle(linept2, linept1)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), lineAng, pt)
        Next

    End Sub
    ''' <summary>
    ''' Arc-wall opening: the same ring layout as GetArcCPs.
    ''' </summary>
    Private Sub GetArcDps(ByVal pt As CadLib.PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim sngWid As Double
        Dim sngAngle As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim ptArr() As CadLib.PointDouble
        Dim ang As Double
        Dim sngLenAng As Double
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        sngPly = GetWallPlyByFid(fno, fid) / 2
        sngLenAng = Func.ComponentMath.GetArcAngleByLength(Arc.Radius, sngLen)
        ReDim ptArr(1)
        Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, ptArr)
        sngWid = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, Arc.OriginPt)
        ' Unlike the other arc builders, the span for the side test is measured as the angle
        ' between the arc's two end points rather than EndAngle minus StartAngle.
        sngAngle = Func.ComponentMath.GetTowLinesAngle(ptArr(0), ptArr(1), Arc.OriginPt)
        ang = Func.ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(7)
        If sngWid > sngAngle / 2 Then
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(sngPly / 2), ang - sngLenAng, ang, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(sngPly / 2), ang - sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang - sngLenAng, ang, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
        Else
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(sngPly / 2), ang, ang + sngLenAng, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang + sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(sngPly / 2), ang + sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang + sngLenAng, ang, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
        End If
    End Sub


    ''' <summary>
    ''' Straight-wall bay window, 14 points. The first six points are three lines across the wall
    ''' (at -sngPly, 0 and +sngPly) spanning sngLen. Two widened lines follow, offset perpendicular
    ''' by angle1, and then lines widened by sngJ1 more and offset by angle2. Everything is rotated
    ''' onto the wall at the end.
    ''' </summary>
    Private Sub GetPCpsByAngle(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal Flag As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim lineAng As Double
        Dim sngLen As Integer
        Dim angle1 As Integer
        Dim angle2 As Integer
        Dim sngPly As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngPly = GetWallPlyByFid(fno, fid)
        If sngPly = -1 Then
            Return
        End If
        sngPly = sngPly / 2
        Dim sngJ1 As Integer
        Dim sngLen1 As Integer
        Dim sngLen2 As Integer
        sngLen = spare(0)
        sngLen2 = spare(2)
        sngJ1 = spare(1)
        ' Extra width added at each end of the first widened line is half of spare(2) minus
        ' spare(0). For example, spare(0) 1800 and spare(2) 2400 give sngLen1 300.
        sngLen1 = (sngLen2 - sngLen) / 2
        angle1 = spare(3)
        ' The second offset is cumulative, spare(3) plus spare(7), so both offsets are measured
        ' from the same +sngPly edge.
        angle2 = spare(3) + spare(7)
        ' Flag flips the thickness and both offsets together, which mirrors the whole shape across
        ' the wall line.
        sngPly = sngPly * Flag
        angle1 = angle1 * Flag
        angle2 = angle2 * Flag
        ReDim ps(13)
        ' If MixPointToPoint's result coincides with linept1, the base spans pt.X to pt.X+sngLen;
        ' otherwise it spans pt.X-sngLen to pt.X. In both cases pt stays one end of the window
        ' rather than its middle.
        If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) = True Then
            ps(0).X = pt.X + sngLen
            ps(0).Y = pt.Y - sngPly
            ps(1).X = pt.X
            ps(1).Y = pt.Y - sngPly
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + sngPly
            ps(5).X = pt.X
            ps(5).Y = ps(4).Y
            ' Widening goes outward at both ends. In the first branch, with sngLen 1800 and
            ' sngLen1 300, ps(6).X is pt.X+2100 and ps(7).X is pt.X-300.
            ps(6).X = ps(4).X + sngLen1
            ps(6).Y = ps(4).Y
            '------------------------------------------------------
            ps(7).X = ps(5).X - sngLen1
            ps(7).Y = ps(6).Y
            ps(8).X = ps(6).X
            ' The ps(8)/ps(9) pair sits angle1 beyond the widened edge at the same x values as
            ' ps(6)/ps(7).
            ps(8).Y = ps(6).Y + angle1
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y
            '----------------------------------------------------
            ps(10).X = ps(6).X + sngJ1
            ' ps(10)/ps(11) widen the edge by sngJ1 more on each side, and ps(12)/ps(13) are then
            ' raised by angle2.
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - sngJ1
            ps(11).Y = ps(7).Y
            '----------------------------------------------------
            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + angle2
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y
            '------------------------------------------------------------------
        Else
            ' Mirror branch: the base runs leftward from pt. With sngLen 1800 and sngLen1 300,
            ' ps(6).X is pt.X+300 and ps(7).X is pt.X-2100.
            ps(0).X = pt.X
            ps(0).Y = pt.Y - sngPly
            ps(1).X = pt.X - sngLen
            ps(1).Y = pt.Y - sngPly
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X - sngLen
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + sngPly
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + sngLen1
            ps(6).Y = ps(4).Y
            '------------------------------------------------------

            ps(7).X = ps(5).X - sngLen1
            ps(7).Y = ps(6).Y
            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + angle1
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y
            '----------------------------------------------------
            ps(10).X = ps(6).X + sngJ1
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - sngJ1
            ps(11).Y = ps(7).Y
            '----------------------------------------------------
            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + angle2
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y
        End If

        lineAng = Func.ComponentMath.GetLineAngle(linept2, linept1)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), lineAng, pt)
        Next
    End Sub
    ''' <summary>
    ''' Arc-wall bay window. Base rings at R-sngPly, R and R+sngPly cover the sngLenAng span. Two
    ''' outer pairs cover wider spans at radius R+sngPly and at R+sngPly plus the offset. The
    ''' offsets are added with no flag, so they always grow the radius.
    ''' </summary>
    Private Sub GetArcPCps(ByVal pt As CadLib.PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim sngWid As Double
        Dim sngAngle As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim ptArr() As CadLib.PointDouble
        Dim ang As Double
        Dim sngLenAng As Double
        Dim sngLen1 As Double
        Dim sngLen2 As Double
        Dim _angle1 As Integer
        Dim _angle2 As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        ' The thickness is halved with no -1 check, and sngPly is not multiplied by any side flag
        ' here.
        sngPly = GetWallPlyByFid(fno, fid) / 2
        ' These come from the same fields as angle1 and angle2 in GetPCpsByAngle, but here they
        ' are applied as radial offsets.
        _angle1 = spare(3)
        _angle2 = spare(3) + spare(7)
        sngLenAng = Func.ComponentMath.GetArcAngleByLength(Arc.Radius, sngLen)
        ' The linear end widening is turned into angle by scaling sngLenAng by the ratio to
        ' spare(0). For example, spare(0) 1800, spare(2) 2400, spare(1) 100 and sngLenAng 20 give
        ' sngLen1 about 3.33 and sngLen2 about 4.44.
        sngLen1 = ((spare(2) - spare(0)) / 2) / spare(0) * sngLenAng
        sngLen2 = (((spare(2) - spare(0)) / 2 + spare(1)) / spare(0)) * sngLenAng
        ReDim ptArr(1)
        Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, ptArr)
        sngWid = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, Arc.OriginPt)
        sngAngle = Arc.EndAngle - Arc.StartAngle
        ang = Func.ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        ' When the side test is true, the base span is ang-sngLenAng to ang, and each widened span
        ' extends that by sngLen1 or sngLen2 at both ends.
        If sngWid > sngAngle / 2 Then
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang - sngLenAng, ang, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, ang - sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)

            ' ps(6)/ps(7) lie on the outer wall face over the span widened by sngLen1. ps(8)/ps(9)
            ' repeat that span at the larger radius.
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng - sngLen1, ang + sngLen1, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
            '----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + _angle1, ang - sngLenAng - sngLen1, ang + sngLen1, ptArr)
            ps(8) = ptArr(0)
            ps(9) = ptArr(1)
            '-----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng - sngLen2, ang + sngLen2, ptArr)
            ' ps(10)/ps(11) and ps(12)/ps(13) use the wider sngLen2 span, at the wall face and at
            ' the second offset radius.
            ps(10) = ptArr(0)
            ps(11) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + _angle2, ang - sngLenAng - sngLen2, ang + sngLen2, ptArr)
            ps(12) = ptArr(0)
            ps(13) = ptArr(1)
        Else
            ' The other side: the base span is ang to ang+sngLenAng, and the widened spans grow it
            ' symmetrically at both ends as before.
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang, ang + sngLenAng, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, ang, ang + sngLenAng, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang, ang + sngLenAng, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)

            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLen1, ang + sngLen1 + sngLenAng, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)

            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + _angle1, ang - sngLen1, ang + sngLen1 + sngLenAng, ptArr)
            ps(8) = ptArr(0)
            ps(9) = ptArr(1)
            '-----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLen2, ang + sngLen2 + sngLenAng, ptArr)
            ps(10) = ptArr(0)
            ps(11) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + _angle2, ang - sngLen2, ang + sngLen2 + sngLenAng, ptArr)
            ps(12) = ptArr(0)
            ps(13) = ptArr(1)
        End If
    End Sub

    ''' <summary>
    ''' Straight-wall bay window with the same 14-point layout, branch test and rotation as
    ''' GetPCpsByAngle. The only difference is that the perpendicular offsets come from spare(4) and
    ''' spare(5).
    ''' </summary>
    Private Sub GetPCpsT(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal Flag As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim lineAng As Double
        Dim sngLen As Integer
        Dim sngH1 As Integer
        Dim sngH2 As Integer
        Dim sngPly As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngPly = GetWallPlyByFid(fno, fid)
        If sngPly = -1 Then
            Return
        End If
        sngPly = sngPly / 2
        Dim sngJ1 As Integer
        Dim sngLen1 As Integer
        Dim sngLen2 As Integer
        sngLen = spare(0)
        sngLen2 = spare(2)
        sngJ1 = spare(1)
        sngLen1 = (sngLen2 - sngLen) / 2
        ' Example: spare(5) 600 and spare(4) 200 give sngH1 400 and sngH2 600. As in
        ' GetPCpsByAngle, both offsets are measured from the +sngPly edge.
        sngH1 = spare(5) - spare(4)
        sngH2 = spare(5)
        ' Flag mirrors thickness and both offsets together, as in GetPCpsByAngle.
        sngPly = sngPly * Flag
        sngH1 = sngH1 * Flag
        sngH2 = sngH2 * Flag
        ReDim ps(13)
        ' The same end-of-window test as GetPCpsByAngle decides whether the base runs rightward or
        ' leftward from pt.
        If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) = True Then
            ps(0).X = pt.X + sngLen
            ps(0).Y = pt.Y - sngPly
            ps(1).X = pt.X
            ps(1).Y = pt.Y - sngPly
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + sngPly
            ps(5).X = pt.X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + sngLen1
            ps(6).Y = ps(4).Y
            '------------------------------------------------------
            ps(7).X = ps(5).X - sngLen1
            ps(7).Y = ps(6).Y
            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + sngH1
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y
            '----------------------------------------------------
            ps(10).X = ps(6).X + sngJ1
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - sngJ1
            ps(11).Y = ps(7).Y
            '----------------------------------------------------
            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + sngH2
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y
            '------------------------------------------------------------------
        Else
            ps(0).X = pt.X
            ps(0).Y = pt.Y - sngPly
            ps(1).X = pt.X - sngLen
            ps(1).Y = pt.Y - sngPly
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X - sngLen
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + sngPly
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + sngLen1
            ps(6).Y = ps(4).Y
            '------------------------------------------------------

            ps(7).X = ps(5).X - sngLen1
            ps(7).Y = ps(6).Y
            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + sngH1
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y
            '----------------------------------------------------
            ps(10).X = ps(6).X + sngJ1
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - sngJ1
            ps(11).Y = ps(7).Y
            '----------------------------------------------------
            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + sngH2
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y
        End If

        lineAng = Func.ComponentMath.GetLineAngle(linept2, linept1)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), lineAng, pt)
        Next
    End Sub
    ''' <summary>
    ''' Arc-wall bay window with the same ring and widened-span layout as GetArcPCps, with sngH1 and
    ''' sngH2 as the radial offsets in place of the spare(3)-based ones.
    ''' </summary>
    Private Sub GetArcPCpsT(ByVal pt As CadLib.PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble)
        If GetCurType() = -1 Then
            Return
        End If
        Dim sngWid As Double
        Dim sngAngle As Double
        Dim sngLen As Integer
        Dim sngPly As Integer
        Dim ptArr() As CadLib.PointDouble
        Dim ang As Double
        Dim sngLenAng As Double
        Dim sngLen1 As Double
        Dim sngLen2 As Double
        Dim sngH1 As Integer
        Dim sngH2 As Integer
        Dim spare() As Integer = Nothing

        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), spare)
        If spare Is Nothing = True Then Return

        sngLen = spare(0)
        sngPly = GetWallPlyByFid(fno, fid) / 2
        ' sngH1 is the difference of spare(5) and spare(4), and sngH2 is spare(5) itself, matching
        ' GetPCpsT.
        sngH1 = spare(5) - spare(4)
        sngH2 = spare(5)
        sngLenAng = Func.ComponentMath.GetArcAngleByLength(Arc.Radius, sngLen)
        ' Angular widening uses the same ratio formula as GetArcPCps, so spare(0) is the divisor
        ' in both.
        sngLen1 = ((spare(2) - spare(0)) / 2) / spare(0) * sngLenAng
        sngLen2 = (((spare(2) - spare(0)) / 2 + spare(1)) / spare(0)) * sngLenAng
        ReDim ptArr(1)
        Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, ptArr)
        sngWid = Func.ComponentMath.GetTowLinesAngle(ptArr(0), pt, Arc.OriginPt)
        sngAngle = Arc.EndAngle - Arc.StartAngle
        ang = Func.ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        ' The side test and span choice are identical to GetArcPCps.
        If sngWid > sngAngle / 2 Then
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang - sngLenAng, ang, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, ang - sngLenAng, ang, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng, ang, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)

            ' Outer wall face over the sngLen1-widened span, with ps(8)/ps(9) repeating it sngH1
            ' further out.
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng - sngLen1, ang + sngLen1, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)
            '----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + sngH1, ang - sngLenAng - sngLen1, ang + sngLen1, ptArr)
            ps(8) = ptArr(0)
            ps(9) = ptArr(1)
            '-----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLenAng - sngLen2, ang + sngLen2, ptArr)
            ps(10) = ptArr(0)
            ps(11) = ptArr(1)
            ' The sngLen2 span pushed out by sngH2 forms the last pair.
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + sngH2, ang - sngLenAng - sngLen2, ang + sngLen2, ptArr)
            ps(12) = ptArr(0)
            ps(13) = ptArr(1)
        Else
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - sngPly, ang, ang + sngLenAng, ptArr)
            ps(0) = ptArr(0)
            ps(1) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, ang, ang + sngLenAng, ptArr)
            ps(2) = ptArr(0)
            ps(3) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang, ang + sngLenAng, ptArr)
            ps(4) = ptArr(0)
            ps(5) = ptArr(1)

            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLen1, ang + sngLen1 + sngLenAng, ptArr)
            ps(6) = ptArr(0)
            ps(7) = ptArr(1)

            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + sngH1, ang - sngLen1, ang + sngLen1 + sngLenAng, ptArr)
            ps(8) = ptArr(0)
            ps(9) = ptArr(1)
            '-----------------------------------
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly, ang - sngLen2, ang + sngLen2 + sngLenAng, ptArr)
            ps(10) = ptArr(0)
            ps(11) = ptArr(1)
            Func.ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + sngPly + sngH2, ang - sngLen2, ang + sngLen2 + sngLenAng, ptArr)
            ps(12) = ptArr(0)
            ps(13) = ptArr(1)
        End If
    End Sub
    ''' <summary>
    ''' Arms region editing on the four real wall layers and prompts the user to pick a wall. Init
    ''' calls it, and RightClick calls it after each placed component, so its CNOArry contents are
    ''' what the tool sees afterwards.
    ''' </summary>
    Private Sub SetInitState()
        'set initial state
        ReDim CNOArry(3)
        CNOArry(0) = GetRealCNO(WallClass.QCNO)
        CNOArry(1) = GetRealCNO(WallClass.QCNO1)
        CNOArry(2) = GetRealCNO(WallClass.QCNO2)
        CNOArry(3) = GetRealCNO(WallClass.QFCNO)
        ' CNOArry is rebuilt here because Init had left it holding the component layers.
        CadObj.SetTool(CadLib.ToolInfo.REGION_EDIT, CNOArry, True)
        ' The tip and status text ask the user to select a wall.
        CadObj.SetTipInfo(CadLib.TipType.CLASSNAME, "请选择墙体", "")
        CadObj.SetStatusTip("请选择墙体")
        CadObj.SetCursor(CadLib.CursorType.ARROW)
        ' Trace points are reset and the selection cleared, so the next click starts a fresh wall
        ' pick.
        CadObj.ResetTracePS()

        '清除所有选中状态,下一步操作
        CadObj.ClearSelected(True)
    End Sub
End Class
