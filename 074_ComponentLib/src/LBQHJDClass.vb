' Lets the user draw, trim, retype, redraw and copy strip components on a CAD canvas. Straight
' pieces come from a clicked polyline, and arcs from three points or from two points plus a
' radius. Every component lives as three objects that share one fid: a centre line or arc on
' RealHJDCNO, an outline on RealHJDCNO1 and a label on RealHJDFCNO. Each also has a parameter item
' id stored in rec.status. The mouse and keyboard overrides collect points in CadObj.TraceReal.
' Finished segments pass through LengthShortLine1, LengthShortLine2 and YCLParallel, which settle
' overlaps with existing pieces before DrawGirder appends the new piece. SetInitState must run
' after every finished or cancelled input so that Curtypes, Ps and the trace start empty together.
Imports System.Math
Imports CadLib
Imports CadLib.MathClass
Imports CadLib.CadStayleClass
Imports Func.SetLineStayleClass
Imports Func.SetLineStayleTwClass
Imports Func.DirlegClass
Imports Func
Imports Func.DBOperationClass
Imports Func.GraphySizeClass
Imports Func.LayParamClass
Imports Func.LayerObjectClass
''' <summary>
''' Drawing tool for the strip layer set. It relies on the base class for CadObj, layer setup, type
''' lookup and the line, arc and label helpers.
''' </summary>
Public Class LBQHJDClass
    Inherits SporadicClass
    ''' <summary>
    ''' Logical codes of the three layers. Instance fields turn them into real layer numbers with
    ''' GetRealCNO. Delete, EditGirder and CopyObj reach the second and third layers as fno + 1 and
    ''' fno + 2, so those codes must map to consecutive real layers.
    ''' </summary>
    Public Shared HJDCNO As Integer = 819
    Public Shared HJDCNO1 As Integer = 820
    Public Shared HJDFCNO As Integer = 821
    Public RealHJDCNO As Integer = GetRealCNO(HJDCNO)
    Public RealHJDCNO1 As Integer = GetRealCNO(HJDCNO1)
    Public RealHJDFCNO As Integer = GetRealCNO(HJDFCNO)
    ''' <summary>
    ''' Shared input mode read by every mouse and key handler: 1 is a polyline of straight pieces, 2
    ''' is a three-point arc and 3 is two chord points followed by a radius or a third point. Any
    ''' other value makes clicks and text do nothing.
    ''' </summary>
    Public Shared style As Integer = 0
    ''' <summary>
    ''' One entry per finished polyline segment. Curtypes(i) holds the type for the piece between
    ''' TraceReal(i) and TraceReal(i + 1), which RightClick depends on.
    ''' </summary>
    Dim Curtypes() As Integer = Nothing
    ''' <summary>
    ''' True only while an arc is waiting for its last input. MouseMove draws a preview only when
    ''' this is set.
    ''' </summary>
    Dim MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' Chord endpoints for mode 3. Ps(0) is the first clicked point and Ps(1) the second, and both
    ''' are cleared again by SetInitState.
    ''' </summary>
    Dim Ps(1) As PointDouble
    ''' <summary>
    ''' Text height for arc labels, also used in EditArcL as the base of the label offset from the
    ''' arc.
    ''' </summary>
    Dim FontSize As Integer = 200

    ''' <summary>
    ''' Any key abandons the current input. Init and RightClick also call this with 0 to cancel.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub Init()
        ' The tool needs a current component row. Without one it warns and resets instead of
        ' opening the dialog.
        If Not IsCurRow() Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Return
        End If
        ' Drawing starts only if the dialog closes with OK. Any other result resets state and
        ' leaves the layer untouched.
        Dim hjDdlg As New LBQHJDdlg
        Dim ret As DialogResult = hjDdlg.ShowDialog()
        If ret <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Return
        End If
        ' The layer is initialised before the attribute form is shown, because GetGirderPs reads
        ' the form's alignment combo for every new straight piece.
        InitLayer("梁板墙后浇带")
        HJDAttribute.Show()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Closes the attribute form that Init opened and repaints, so no half-drawn preview remains.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
        HJDAttribute.Close()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Handles typed input. Mode 1 records a segment type the same way a click does, and mode 3
    ''' takes either the second point or the radius.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 1 Then
            If CadObj.TraceReal.Length > 1 Then
                ' Grows Curtypes by one each time a typed point completes a segment. After n
                ' points it holds n - 1 types, matching the segments RightClick walks.
                If Curtypes Is Nothing Then
                    ReDim Curtypes(0)
                Else
                    ReDim Preserve Curtypes(Curtypes.Length)
                End If
                Curtypes(Curtypes.Length - 1) = GetCurType()
            End If
        ElseIf style = 2 Then
        ElseIf style = 3 Then
            ' Non-numeric text is ignored here, so in mode 3 Value1 can safely be converted to a
            ' radius below.
            If Not IsNumeric(Value1) Then
                Return
            End If
            ' A typed second point plays the same role as the second click in LeftClick: it fixes
            ' the chord end and starts the radius preview.
            If CadObj.TraceReal.Length = 2 Then
                Ps(1) = CadObj.TraceReal(1)
                CadObj.SetTipInfo(TipType.Enter, "输入半径", "")
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length >= 3 Then
                Dim Radius As Double = Value1
                ' The third trace point tells CalOriginPt which side of the chord the centre lies
                ' on. If no centre exists for this radius, nothing is drawn and input stays open.
                Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                If ComponentMath.IsPtDblNothing(OriginPt) Then
                    Return
                End If
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                Me.CalArcInfo(OriginPt, Radius, CadObj.TraceReal(0), StartAngle, EndAngle)
                ' Ply is half the strip width and is stored as Integer, so VB rounds the division
                ' half to even: a width of 5 gives 2, and a width of 7 gives 4.
                Dim Ply As Integer = GetHJDWidth(GetPubId(GetCurType))
                Ply = Ply / 2
                ' NewStep is called once before ApendArcHJD writes all three layer objects of the
                ' arc.
                CadObj.NewStep()
                ApendArcHJD(OriginPt, Radius, StartAngle, EndAngle, Ply, GetCurType)
                MouseMoveFlag = False
                SetInitState()
            End If
         End If
    End Sub
    ''' <summary>
    ''' Works out the start and end angles of the arc over chord Ps(0) to Ps(1) around OriginPt. The
    ''' pt argument is not read. The angle at the origin picks which chord end starts the arc, so
    ''' the arc is always listed in increasing angle order.
    ''' </summary>
    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, ByRef StartAngle As Double, ByRef EndAngle As Double)
        Dim Angle As Double = ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        ' An angle above 180 degrees means the chord ends are in the other order, so the two ends
        ' swap roles.
        If (Angle > 180) Then
            StartAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If
        ' Keeps the sweep positive across zero. For example, start 300 and end 30 becomes end 390,
        ' which is a 90 degree arc.
        If EndAngle < StartAngle Then
            EndAngle = EndAngle + 360
        End If
    End Sub
    ''' <summary>
    ''' Rubber-band preview for arcs. It only draws while MouseMoveFlag is set and needs no work in
    ''' mode 1.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then
            Return
        End If
        If style = 1 Then
        ElseIf style = 2 Then
            If (Not MouseMoveFlag) Then
                Return
            End If
            Dim OriginPt As PointDouble = Nothing
            Dim Radius As Double = 0
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            If (CadObj.TraceReal.Length < 3) Then
                Return
            End If

            ' The preview circle passes through the three trace points. If ThreeEnsureCircle
            ' fails, as it may for points in a line, no preview is drawn.
            If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), OriginPt, Radius, StartAngle, EndAngle) Then
                Return
            End If

            ' RealToSrc maps points, not lengths. The screen radius is therefore found by mapping
            ' the circle's leftmost point and the centre, then measuring the distance between
            ' them.
            Dim StartPt As PointDouble = Nothing
            StartPt.X = OriginPt.X - Radius
            StartPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            StartPt = CadObj.RealToSrc(StartPt)

            Radius = ComponentMath.CalcDistance(StartPt, OriginPt)
            ComponentMath.DrawArc(OriginPt, Radius, StartAngle, EndAngle, CadObj, False)
        ElseIf style = 3 Then
            If (Not MouseMoveFlag) Then
                Return
            End If

            ' In mode 3 the cursor acts as the third point. The radius and centre are recomputed
            ' from the chord Ps and the current mouse position on every move.
            Dim p1 As CadLib.PointDouble = CadObj.SrcToReal(p)
            Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), p1)
            Dim OriginPt As CadLib.PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, p1)
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0

            Me.CalArcInfo(OriginPt, Radius, p1, StartAngle, EndAngle)

            Dim StartPt As PointDouble = Nothing
            StartPt.X = OriginPt.X - Radius
            StartPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            StartPt = CadObj.RealToSrc(StartPt)
            Dim [try] As Double = ComponentMath.CalcDistance(StartPt, OriginPt)
            ComponentMath.DrawArc(OriginPt, [try], StartAngle, EndAngle, CadObj, False)
        End If
    End Sub

    ''' <summary>
    ''' In mode 1 with at least two points, the right click commits every segment. In any other case
    ''' it cancels input.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            If CadObj.TraceReal.Length >= 2 Then
                ' A single NewStep covers every segment committed by this click.
                CadObj.NewStep()
                Dim OnePt As PointDouble = Nothing
                Dim TwoPt As PointDouble = Nothing
                ' Each segment goes through four calls in order: trim the new ends against
                ' existing outlines, trim existing pieces against the new band, resolve collinear
                ' overlaps, then append. OnePt and TwoPt are passed ByRef to the trims, so later
                ' calls see the shortened ends.
                For i As Integer = 0 To CadObj.TraceReal.Length - 2
                    OnePt = CadObj.TraceReal(i)
                    TwoPt = CadObj.TraceReal(i + 1)
                    If ComponentMath.IsPtDblNothing(OnePt) Or ComponentMath.IsPtDblNothing(TwoPt) Then
                        Continue For
                    End If
                    LengthShortLine1(OnePt, TwoPt)
                    LengthShortLine2(OnePt, TwoPt, Curtypes(i))
                    YCLParallel(OnePt, TwoPt, Curtypes(i))
                    DrawGirder(OnePt, TwoPt, Curtypes(i))
                Next
                CadObj.Repaint(1)
                SetInitState()
            Else
                KeyPress(0)
                Return
            End If
        Else
            KeyPress(0)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Finds existing centre lines inside the bounding box of the new segment pt1 to pt2. Each
    ''' straight one parallel to it goes to Paralllel, which may delete, shorten or split the
    ''' existing piece. The type argument is not read.
    ''' </summary>
    Public Sub YCLParallel(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim mbr As New MBRVar
        GetMbrValue(pt1, pt2, mbr)
        Dim Fids() As Integer = Nothing
        ' An empty or missing result ends the search. Arcs in the box are skipped because only
        ' PolyLineBlock ends are compared.
        CadObj.GetLayerObj(RealHJDCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Fids, True)
        If Not Fids Is Nothing Then
            If Fids.Length = 0 Then
                Return
            End If
            Dim blob As GraphicsBlock = Nothing
            Dim LinePt1 As PointDouble = Nothing
            Dim LinePt2 As PointDouble = Nothing
            For i As Integer = 0 To Fids.Length - 1
                blob = Nothing
                blob = CadObj.GetObjValue(RealHJDCNO, Fids(i))
                If blob Is Nothing Then
                    Continue For
                End If
                If TypeOf blob Is PolyLineBlock Then
                    LinePt1 = DirectCast(blob, PolyLineBlock).ps(0)
                    LinePt2 = DirectCast(blob, PolyLineBlock).ps(1)
                    If ComponentMath.IsParallel(pt1, pt2, LinePt1, LinePt2) Then
                        Paralllel(pt1, pt2, LinePt1, LinePt2, Fids(i))
                    End If
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the parameter item for a piece from pt1 to pt2 cut out of existing object fid and
    ''' returns the new item id, which callers store in rec.status. The two endpoint values of the
    ''' original are linearly interpolated to the new ends.
    ''' </summary>
    Private Function EditGirderParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Integer
        Dim LayParamNo As Integer = 0
        Dim ProNo As Integer = 0
        Dim ItemNo As Integer = 0
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim ret As Integer = rec.status
        ' rec.status holds the original item id. From it this call gets the property row number in
        ' ProNo and the parameter number in LayParamNo.
        Getlay_cpt_itemIds(ret, ProNo, 0, 0, LayParamNo)

        Dim OnePt As New PointDouble, TwoPt As New PointDouble, InPro1Pt As String = "", InProPt2 As String = "", OutProPt As String = ""
        Dim IsProper As Integer = 0
        Getlay_cpt_property(ProNo, OnePt, InPro1Pt, TwoPt, InProPt2, Nothing, OutProPt, IsProper)

        ' When the flag is 1 or both end values are equal, no interpolation is needed. A new item
        ' simply points at the existing property row.
        If IsProper = 1 Or (InPro1Pt = InProPt2) Then
            ItemNo = GetLay_cpt_itemNextId()
            Insertlay_cpt_item(ItemNo, ProNo, 0, 0, LayParamNo)
            GoTo Walt_Back2
        End If
        Dim pro1 As Double = 0.0, pro2 As Double = 0.0
        ' An end that coincides with an original endpoint takes that endpoint's value unchanged.
        If ComponentMath.IsSamePoint(pt1, OnePt) Then
            pro1 = InPro1Pt
        ElseIf ComponentMath.IsSamePoint(pt1, TwoPt) Then
            pro1 = InProPt2
        Else
            ' Otherwise the value is interpolated from the lower end. For example, with OnePt
            ' value 100, TwoPt value 300, a length of 1000 and pt1 250 from OnePt, the result is
            ' 250 × 200 / 1000 + 100 = 150. Both values go through CInt, so they must be numeric
            ' strings.
            Dim angle As Double = Nothing
            Dim linelenth As Double = ComponentMath.CalcDistance(OnePt, TwoPt)
            ' When the first value is higher, distances are measured from TwoPt instead, so the
            ' result still rises from the lower end.
            If CInt(InPro1Pt) > CInt(InProPt2) Then
                angle = ComponentMath.CalcDistance(TwoPt, pt1)
                pro1 = angle * (CInt(InPro1Pt) - CInt(InProPt2)) / linelenth + CInt(InProPt2)
            Else
                angle = ComponentMath.CalcDistance(OnePt, pt1)
                pro1 = angle * (CInt(InProPt2) - CInt(InPro1Pt)) / linelenth + CInt(InPro1Pt)
            End If
        End If


        ' The second end is handled the same way as the first.
        If ComponentMath.IsSamePoint(pt2, OnePt) Then
            pro2 = InPro1Pt
        ElseIf ComponentMath.IsSamePoint(pt2, TwoPt) Then
            pro2 = InProPt2
        Else
            Dim angle As Double = Nothing
            Dim linelength As Double = ComponentMath.CalcDistance(OnePt, TwoPt)
            If CInt(InPro1Pt) > CInt(InProPt2) Then
                angle = ComponentMath.CalcDistance(TwoPt, pt2)
                pro2 = angle * (CInt(InPro1Pt) - CInt(InProPt2)) / linelength + CInt(InProPt2)
            Else
                angle = ComponentMath.CalcDistance(OnePt, pt2)
                pro2 = angle * (CInt(InProPt2) - CInt(InPro1Pt)) / linelength + CInt(InPro1Pt)
            End If
        End If
        ' A property row, item and parameter number are all newly allocated. The interpolated
        ' values are rounded with CInt and stored as strings along with the new end coordinates.
        ItemNo = GetLay_cpt_itemNextId()
        ProNo = GetLay_cpt_propertyNextId()
        LayParamNo = GetLay_ParamNextId()
        Insertlay_cpt_property(ProNo, 0, CStr(CInt(pro1)), CStr(CInt(pro2)), "", OutProPt, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Insertlay_cpt_item(ItemNo, ProNo, 0, 0, LayParamNo)
Walt_Back2:
        Return ItemNo
    End Function
    ''' <summary>
    ''' Rewrites existing object fid in place with centre points ps1 and outline points ps2. A new
    ''' parameter item is derived from the old one through EditGirderParam.
    ''' </summary>
    Private Sub EditGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim IsProAttr As Integer = EditGirderParam(fno, fid, ps1(0), ps1(1))
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = IsProAttr
        rec.caption = GetNameByType(type)
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        ' The label width is taken from the outline side between points 1 and 2, which is the
        ' cross width of the piece.
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), ComponentMath.CalcDistance(ps2(1), ps2(2)))
    End Sub
    ''' <summary>
    ''' Settles an existing centre line fid that is parallel to the new segment line1. The first
    ''' four branches cover a shared endpoint, and the last covers overlap without a shared end. The
    ''' new segment is appended later by DrawGirder, so here only the existing piece is deleted,
    ''' shortened or split.
    ''' </summary>
    Private Sub Paralllel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)
        Dim douAngle1 As Double
        Dim douAngle2 As Double
        ' A shared endpoint matters only when both lines leave it in the same direction, within
        ' 0.1 degree. Otherwise the branch falls through without change.
        If ComponentMath.IsSamePoint(line1pt1, line2pt1) Then
            douAngle1 = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            douAngle2 = ComponentMath.GetLineAngle(line2pt2, line2pt1)

            If Math.Abs(douAngle1 - douAngle2) < 0.1 Then  '在一进两出线的1点上,且角度相等
                ' If the new segment is at least as long as the existing one, it covers it, and
                ' the existing piece is removed from all three layers.
                If (ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2)) Then
                    '删除第二条长度小的
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    '把第一条移到第二条上
                    Dim rec As New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, rec)
                    Dim Ps1() As PointDouble = Nothing
                    Dim Ps2() As PointDouble = Nothing
                    Dim i As Integer = GetHJDWidth(GetPubId(rec.type))
                    ' The existing piece is longer. It is rebuilt from the new segment's far end
                    ' to its own far end, keeping only the part the new segment does not cover.
                    GraphySizeClass.GetGirderPs(line1pt2, line2pt2, i / 2, Ps1, Ps2)
                    EditGirder(Ps1, Ps2, RealHJDCNO, fid, rec.type)
                End If
                Return
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt1, line2pt2) Then
            douAngle1 = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            douAngle2 = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(douAngle1 - douAngle2) < 0.1 Then  '在一进两出线的1点上,且角度相等
                If (ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2)) Then
                    '删除第二条长度小的
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    '把第一条移到第二条上
                    Dim FillGirderps() As PointDouble = Nothing
                    Dim MidGirderPs() As PointDouble = Nothing
                    Dim rec As New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, rec)
                    Dim i As Integer = GetHJDWidth(GetPubId(rec.type))
                    GraphySizeClass.GetGirderPs(line2pt1, line1pt2, i / 2, FillGirderps, MidGirderPs)
                    EditGirder(FillGirderps, MidGirderPs, RealHJDCNO, fid, rec.type)
                End If
                Return
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt1) Then

            douAngle1 = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            douAngle2 = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(douAngle1 - douAngle2) < 0.1 Then
                If (ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2)) Then
                    '删除第二条长度小的
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    '把第一条移到第二条上
                    Dim MidGirderPs() As PointDouble = Nothing
                    Dim FillGirderps() As PointDouble = Nothing
                    Dim rec As New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, rec)
                    Dim i As Integer = GetHJDWidth(GetPubId(rec.type))
                    ' The shared point is the new segment's end and the existing segment's start.
                    ' The remainder runs between the two far ends.
                    GraphySizeClass.GetGirderPs(line2pt2, line1pt1, i / 2, MidGirderPs, FillGirderps)
                    EditGirder(MidGirderPs, FillGirderps, RealHJDCNO, fid, rec.type)

                End If
                Return
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt2) Then
            douAngle1 = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            douAngle2 = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(douAngle1 - douAngle2) < 0.1 Then
                If (ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2)) Then
                    '删除第二条长度小的
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    '把第一条移到第二条上
                    Dim FillGirderps() As PointDouble = Nothing
                    Dim MidGirderPs() As PointDouble = Nothing
                    Dim rec As New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, rec)
                    Dim i As Integer = GetHJDWidth(GetPubId(rec.type))
                    ' Both segments end at the shared point. The remainder again runs between the
                    ' two starts.
                    GraphySizeClass.GetGirderPs(line2pt1, line1pt1, i / 2, FillGirderps, MidGirderPs)
                    EditGirder(FillGirderps, MidGirderPs, RealHJDCNO, fid, rec.type)
                End If
                Return
            End If
        Else
            ' No shared endpoint. The existing piece's flag is read first, because it decides the
            ' label pen of any pieces split from it.
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(RealHJDCNO, fid, rec)
            '两条平行线，呼叫者是长度短的，不一定同一个线方向

            Dim Propid, pointid, ItemNo As Integer
            Propid = 0
            pointid = 0
            ItemNo = 0
            Getlay_cpt_itemIds(rec.status, pointid, 0, 0, ItemNo)
            Dim OnePt As New PointDouble
            Dim IsProper As Integer = 0
            Getlay_cpt_property(pointid, OnePt, Nothing, Nothing, Nothing, Nothing, Nothing, IsProper)
            ' Only overlap cases accepted by IsLineCantionLine are handled. In every other case
            ' the existing piece is left unchanged.
            If ComponentMath.IsLineCantionLine(line1pt1, line1pt2, line2pt1, line2pt2, False) Then
                ' 判定直线1的2端点与直线的位置关系：
                Dim BreakPoint As New PointDouble
                ' The new segment's ends are projected perpendicularly onto the existing line to
                ' find where the overlap starts and ends.
                Dim JoinLinePt As PointDouble = ComponentMath.NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                Dim ExitLinePt As PointDouble = ComponentMath.NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                ' Both projections fall on the existing piece, so the new segment sits inside it.
                ' The existing piece is split into two outer parts and the original is deleted.
                If (ComponentMath.IsBreakLine(line2pt1, line2pt2, JoinLinePt) AndAlso ComponentMath.IsBreakLine(line2pt1, line2pt2, ExitLinePt)) Then
                    Dim width1 As Integer
                    Dim pt() As PointDouble = Nothing
                    Dim mbr() As PointDouble = Nothing

                    '是一进两出的线
                    If ComponentMath.CalcDistance(JoinLinePt, line2pt1) < ComponentMath.CalcDistance(JoinLinePt, line2pt2) Then
                        width1 = GetHJDWidth(GetPubId(rec.type))


                        GraphySizeClass.GetGirderPs(line2pt1, JoinLinePt, width1 / 2, pt, mbr)
                        ' Each part gets its own interpolated parameter item and a fresh fid from
                        ' ProjFid, because the original fid is deleted afterwards.
                        Dim havid As Integer = EditGirderParam(RealHJDCNO, fid, pt(0), pt(1))
                        rec.status = havid
                        rec.fid = ProjFid.NextVal
                        Dim pen1 As Integer = GetLayPenCode(rec.type)
                        Dim pen2 As Integer
                        ' Labels use the layer pen when the original flag is nonzero, and the next
                        ' pen code when it is zero. Centre lines and outlines always use the layer
                        ' pen.
                        If IsProper <> 0 Then
                            pen2 = pen1
                        Else
                            pen2 = pen1 + 1
                        End If
                        AddLine(RealHJDCNO, rec, pt(0), pt(1), pen1)
                        AddLines(RealHJDCNO1, rec, CadObj, mbr, pen1, pen1)
                        AddLineFont(RealHJDFCNO, rec, CadObj, pt(0), pt(1), width1, pen2)

                        GraphySizeClass.GetGirderPs(line2pt2, ExitLinePt, width1 / 2, pt, mbr)
                        havid = EditGirderParam(RealHJDCNO, fid, pt(0), pt(1))
                        rec.status = havid
                        rec.fid = ProjFid.NextVal
                        AddLine(RealHJDCNO, rec, pt(0), pt(1), pen1)
                        AddLines(RealHJDCNO1, rec, CadObj, mbr, pen1, pen1)
                        AddLineFont(RealHJDFCNO, rec, CadObj, pt(0), pt(1), width1, pen2)

                        ' The original is deleted only after both parts are added, so its record
                        ' stays readable for the EditGirderParam calls above.
                        CadObj.DeleteObject(RealHJDCNO, fid)
                        CadObj.DeleteObject(RealHJDCNO1, fid)
                        CadObj.DeleteObject(RealHJDFCNO, fid)

                        Return
                    Else
                        width1 = GetHJDWidth(GetPubId(rec.type))
                        GraphySizeClass.GetGirderPs(line2pt1, ExitLinePt, width1 / 2, pt, mbr)
                        Dim havid As Integer = EditGirderParam(RealHJDCNO, fid, pt(0), pt(1))
                        rec.status = havid
                        rec.fid = ProjFid.NextVal
                        Dim pen1 As Integer = GetLayPenCode(rec.type)
                        Dim pen2 As Integer
                        If IsProper <> 0 Then
                            pen2 = pen1
                        Else
                            pen2 = pen1 + 1
                        End If
                        AddLine(RealHJDCNO, rec, pt(0), pt(1), pen1)
                        AddLines(RealHJDCNO1, rec, CadObj, mbr, pen1, pen1)
                        AddLineFont(RealHJDFCNO, rec, CadObj, pt(0), pt(1), width1, pen2)

                        GraphySizeClass.GetGirderPs(line2pt2, JoinLinePt, width1 / 2, pt, mbr)
                        havid = EditGirderParam(RealHJDCNO, fid, pt(0), pt(1))
                        rec.status = havid
                        rec.fid = ProjFid.NextVal
                        AddLine(RealHJDCNO, rec, pt(0), pt(1), pen1)
                        AddLines(RealHJDCNO1, rec, CadObj, mbr, pen1, pen1)
                        AddLineFont(RealHJDFCNO, rec, CadObj, pt(0), pt(1), width1, pen2)

                        CadObj.DeleteObject(RealHJDCNO, fid)
                        CadObj.DeleteObject(RealHJDCNO1, fid)
                        CadObj.DeleteObject(RealHJDFCNO, fid)
                        Return
                    End If
                Else
                    '取短线的断点
                    If ComponentMath.IsBreakLine(line2pt1, line2pt2, JoinLinePt) Then
                        BreakPoint = JoinLinePt
                    ElseIf ComponentMath.IsBreakLine(line2pt1, line2pt2, ExitLinePt) Then
                        BreakPoint = ExitLinePt
                    Else
                        ' When neither projection lands on the existing piece, the test is
                        ' reversed. If the existing start projects onto the new segment, the
                        ' existing piece counts as covered and is deleted.
                        JoinLinePt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                        If ComponentMath.IsBreakLine(line1pt1, line1pt2, JoinLinePt) Then
                            '删除第二条线段
                            CadObj.DeleteObject(RealHJDCNO, fid)
                            CadObj.DeleteObject(RealHJDCNO1, fid)
                            CadObj.DeleteObject(RealHJDFCNO, fid)
                            Return
                        End If
                        Return
                    End If
                    Dim newTwoPt1 As New PointDouble
                    Dim newTwoPt2 As New PointDouble
                    ' The existing endpoint that projects onto the new segment is the covered one.
                    ' The other endpoint, newTwoPt2, is kept and the piece is rebuilt from it to
                    ' the cut point.
                    JoinLinePt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If ComponentMath.IsBreakLine(line1pt1, line1pt2, JoinLinePt) Then 'line2pt1在短线上
                        newTwoPt1 = line2pt1
                        newTwoPt2 = line2pt2
                    Else '投影到长线上
                        newTwoPt1 = line2pt2
                        newTwoPt2 = line2pt1
                    End If
                    Dim rec1 As New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, rec1)
                    Dim pt() As PointDouble = Nothing
                    Dim mbr() As PointDouble = Nothing
                    Dim width As Integer = GetHJDWidth(GetPubId(rec1.type))
                    GraphySizeClass.GetGirderPs(newTwoPt2, BreakPoint, width / 2, pt, mbr)
                    EditGirder(pt, mbr, RealHJDCNO, fid, rec1.type)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Trims the new segment pt1 to pt2 so it stops at an existing centre line when exactly one end
    ''' lies inside that piece's outline band. Both points are ByRef, so the caller's segment
    ''' changes. It returns after the first trim, or when both ends lie in one band.
    ''' </summary>
    Public Sub LengthShortLine1(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim mbr As New MBRVar
        GetMbrValue(pt1, pt2, mbr)
        Dim fids() As Integer = Nothing

        ' Candidates come from the outline layer, but their geometry and record are read from the
        ' centre layer under the same fid.
        GetObjfidsBymbr(CadObj, mbr, RealHJDCNO1, fids)
        If fids Is Nothing Then
            Return
        End If
        Dim blob As GraphicsBlock = Nothing
        Dim width As Integer
        Dim rec As New GraphyRec
        For i As Integer = 0 To fids.Length - 1
            blob = CadObj.GetObjValue(RealHJDCNO, fids(i), rec)
            width = GetHJDWidth(GetPubId(rec.type))
            If blob Is Nothing Then
                Continue For
            ElseIf Not TypeOf blob Is PolyLineBlock Then
                Continue For
            End If
            Dim LinePt1 As PointDouble = DirectCast(blob, PolyLineBlock).ps(0)
            Dim LinePt2 As PointDouble = DirectCast(blob, PolyLineBlock).ps(1)

            Dim newlinePt1 As PointDouble = LinePt1
            Dim newlinePt2 As PointDouble = LinePt2
            Dim newTwoPt1 As PointDouble = LinePt1
            Dim newTwoPt2 As PointDouble = LinePt2

            ' The band is widened by one unit beyond half the width on each side. CInt rounds half
            ' to even, so a width of 300 gives 151 and a width of 5 gives 3.
            ComponentMath.MoveByCross(newlinePt1, newlinePt2, CInt(width / 2) + 1)
            ComponentMath.MoveByCross(newTwoPt1, newTwoPt2, -CInt(width / 2) - 1)

            ' The band is a closed five-point rectangle converted to integer Points, so the inside
            ' test is done at whole-unit precision.
            Dim mypath As New System.Drawing.Drawing2D.GraphicsPath()
            Dim rectPs(4) As PointDouble
            rectPs(0) = newlinePt1
            rectPs(1) = newTwoPt1
            rectPs(2) = newTwoPt2
            rectPs(3) = newlinePt2
            rectPs(4) = newlinePt1
            Dim pts() As System.Drawing.Point = Nothing
            ComponentMath.PsDblToPs(rectPs, pts)
            mypath.AddLines(pts)

            ' Parallel pieces are skipped here, because YCLParallel and Paralllel handle them.
            If ComponentMath.IsParallel(pt1, pt2, LinePt1, LinePt2) Then
                Continue For
            ElseIf mypath.IsVisible(ComponentMath.PointDblToPoint(pt1)) AndAlso mypath.IsVisible(ComponentMath.PointDblToPoint(pt2)) Then
                Return
            ElseIf mypath.IsVisible(ComponentMath.PointDblToPoint(pt1)) Then
                'pt2不可见，删除第一线点
                Dim oldpt2 As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, LinePt1, LinePt2)
                If ComponentMath.IsPtDblNothing(oldpt2) Then
                    Continue For
                End If
                pt1 = oldpt2
                Return
            ElseIf mypath.IsVisible(ComponentMath.PointDblToPoint(pt2)) Then
                'pt1不可见,删除第二个点
                Dim newpt2 As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, LinePt1, LinePt2)
                If ComponentMath.IsPtDblNothing(newpt2) Then
                    Continue For
                End If
                pt2 = newpt2
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' The reverse of LengthShortLine1. It builds a band around the new segment using the width of
    ''' type, then shortens existing centre lines that reach into it so they stop at the new
    ''' segment's line.
    ''' </summary>
    Public Sub LengthShortLine2(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByVal type As Integer)
        Dim blob As GraphicsBlock = Nothing
        Dim width As Integer = GetHJDWidth(GetPubId(type))
        Dim newTwoPt1 As PointDouble = pt1
        Dim newTwoPt2 As PointDouble = pt2
        Dim newTwoPt3 As PointDouble = pt1
        Dim newTwoPt4 As PointDouble = pt2

        ' The same one-unit margin beyond half width is used as in LengthShortLine1, so both trims
        ' treat a touching end the same way.
        ComponentMath.MoveByCross(newTwoPt1, newTwoPt2, CInt(width / 2) + 1)
        ComponentMath.MoveByCross(newTwoPt3, newTwoPt4, -CInt(width / 2) - 1)

        Dim mypath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim rectPs(4) As PointDouble
        rectPs(0) = newTwoPt1
        rectPs(1) = newTwoPt3
        rectPs(2) = newTwoPt4
        rectPs(3) = newTwoPt2
        rectPs(4) = newTwoPt1
        Dim pts() As System.Drawing.Point = Nothing
        ComponentMath.PsDblToPs(rectPs, pts)
        mypath.AddLines(pts)

        Dim mbr As New MBRVar
        ' Candidates are looked up by the bounding box of the whole band, not just the centre
        ' line, so pieces that touch only the edge are found.
        GetMbrValue(rectPs, mbr)
        Dim fids() As Integer = Nothing
        GetObjfidsBymbr(CadObj, mbr, RealHJDCNO, fids)

        If fids Is Nothing Then
            Return
        End If
        Dim rec As New GraphyRec
        For i As Integer = 0 To fids.Length - 1
            blob = CadObj.GetObjValue(RealHJDCNO, fids(i), rec)
            If blob Is Nothing Then
                Continue For
            ElseIf Not TypeOf blob Is PolyLineBlock Then
                Continue For
            End If
            Dim linePt1 As PointDouble = DirectCast(blob, PolyLineBlock).ps(0)
            Dim linePt2 As PointDouble = DirectCast(blob, PolyLineBlock).ps(1)
            ' An existing piece lying wholly inside the band ends the scan without changes, and
            ' later candidates are not visited.
            If mypath.IsVisible(ComponentMath.PointDblToPoint(linePt1)) AndAlso mypath.IsVisible(ComponentMath.PointDblToPoint(linePt2)) Then

                Return
            ElseIf mypath.IsVisible(ComponentMath.PointDblToPoint(linePt1)) Then
                'pt2不可见,删除第一线点
                Dim oldpt2 As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, linePt1, linePt2)
                If ComponentMath.IsPtDblNothing(oldpt2) Then
                    Continue For
                End If
                ' If the crossing falls on the end that lies outside, nothing of the piece
                ' survives and all three of its objects are deleted.
                If ComponentMath.IsSamePoint(linePt2, oldpt2) Then
                    Delete(RealHJDCNO, fids(i))
                    Continue For
                End If
                Dim ps1() As PointDouble = Nothing
                Dim ps2() As PointDouble = Nothing
                Dim width1 As Integer = GetHJDWidth(GetPubId(rec.type))
                ' The piece is rebuilt from its outside end to the crossing point, keeping its own
                ' type and width.
                GraphySizeClass.GetGirderPs(linePt2, oldpt2, width1 / 2, ps1, ps2)
                EditGirder(ps1, ps2, RealHJDCNO, fids(i), rec.type)
            ElseIf mypath.IsVisible(ComponentMath.PointDblToPoint(linePt2)) Then
                Dim oldpt1 As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, linePt1, linePt2)
                If ComponentMath.IsPtDblNothing(oldpt1) Then
                    Continue For
                End If
                If ComponentMath.IsSamePoint(linePt1, oldpt1) Then
                    Delete(RealHJDCNO, fids(i))
                    Continue For
                End If
                Dim ps1() As PointDouble = Nothing
                Dim ps2() As PointDouble = Nothing
                Dim width1 As Integer = GetHJDWidth(GetPubId(rec.type))
                GraphySizeClass.GetGirderPs(linePt1, oldpt1, width1 / 2, ps1, ps2)
                EditGirder(ps1, ps2, RealHJDCNO, fids(i), rec.type)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends a new arc component with a new fid. It places the centre arc on the first layer, an
    ''' outline made of an inner arc, an outer arc and two radial end lines on the second, and a
    ''' label on the third. Ply is half the width, so the band spans Radius - Ply to Radius + Ply.
    ''' </summary>
    Public Sub ApendArcHJD(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim one As Integer = 1
        Dim ProStr As String = ""
        ' Arcs get a fresh parameter item with flag 1 and empty end values.
        Dim IsProAttr As Integer = ApendHJDParam(one, ProStr, ProStr, "")
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = IsProAttr
        rec.caption = GetNameByType(type)
        Dim Pen As Integer = GetLayPenCode(type)
        AddArc(RealHJDCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Pen)

        Dim lineblock(1) As PolyLineBlock
        Dim pt1() As PointDouble = Nothing
        Dim pt2() As PointDouble = Nothing
        ' GetArcTowPs returns the end points of an arc at the given radius. Joining inner and
        ' outer ends closes the outline at both ends.
        ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, pt1)
        ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, pt2)
        lineblock(0) = LineObj(pt1(0), pt2(0))
        lineblock(1) = LineObj(pt1(1), pt2(1))

        Dim bolbs(1) As ArcBlock
        bolbs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        bolbs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealHJDCNO1, rec, CadObj, lineblock, bolbs, Pen, Pen)
        AddArcFont(RealHJDFCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, Pen)

    End Sub

    ''' <summary>
    ''' Collects clicks for the current mode. Mode 1 records a segment type per click, and modes 2
    ''' and 3 create the arc on the click that completes it.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.SetTipInfo(TipType.Point, "", "")
            ' The first click starts the trace without a segment, and each later click appends one
            ' type.
            If CadObj.TraceReal.Length > 1 Then
                If Curtypes Is Nothing Then
                    ReDim Curtypes(0)
                Else
                    ReDim Preserve Curtypes(Curtypes.Length)
                End If
                Curtypes(Curtypes.Length - 1) = GetCurType()
            End If
        ElseIf style = 2 Then '三点画弧
            ' Mode 2 prompts for the middle point and then the third point. The preview starts
            ' after the second click.
            If CadObj.TraceReal.Length = 1 Then
                CadObj.SetTipInfo(TipType.Pass, "请输入中间一点", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                CadObj.SetTipInfo(TipType.Pass, "输入第三点", "")
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length = 3 Then
                Dim OriginPt As PointDouble = Nothing
                Dim Radius As Double = 0
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                ' A failed circle fit returns without resetting, so the trace stays as entered.
                If Not ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), OriginPt, Radius, StartAngle, EndAngle) Then
                    Return
                End If
                Dim Ply As Integer = GetHJDWidth(GetPubId(GetCurType))
                Ply = Ply / 2
                CadObj.NewStep()
                ApendArcHJD(OriginPt, Radius, StartAngle, EndAngle, Ply, GetCurType)
                MouseMoveFlag = False
                SetInitState()
            End If
        ElseIf style = 3 Then
            ' In mode 3, the first two clicks store the chord ends. After that, MouseMoveFlag
            ' marks that a third click, or a typed radius in TextEnter, will close the arc.
            If MouseMoveFlag = False Then
                If CadObj.TraceReal.Length = 1 Then
                    Ps(0) = CadObj.TraceReal(0)
                    CadObj.SetTipInfo(TipType.Point, "请输入第二点", "")
                ElseIf CadObj.TraceReal.Length = 2 Then
                    Ps(1) = CadObj.TraceReal(1)
                    CadObj.SetTipInfo(TipType.Enter, "输入半径", "")
                    MouseMoveFlag = True
                End If
            Else
                If CadObj.TraceReal.Length = 3 Then
                    ' The third click sets the radius through CalRadius and picks the centre side,
                    ' matching the live preview in MouseMove.
                    Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
                    Dim OriginPt As PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                    Dim StartAngle As Double = 0
                    Dim EndAngle As Double = 0
                    Me.CalArcInfo(OriginPt, Radius, CadObj.TraceReal(2), StartAngle, EndAngle)
                    Dim Ply As Integer = GetHJDWidth(GetPubId(GetCurType))
                    Ply = Ply / 2
                    CadObj.NewStep()
                    ApendArcHJD(OriginPt, Radius, StartAngle, EndAngle, Ply, GetCurType)
                    MouseMoveFlag = False
                    SetInitState()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes a component from three consecutive layers starting at fno. It always returns True.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function


    ''' <summary>
    ''' Changes the type of each listed component by appending a new one with a new fid, rebuilt at
    ''' the width of the new type, and then deleting the old one.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i)
            Dim blob As GraphicsBlock = CadObj.GetObjValue(RealHJDCNO, fid)
            If blob Is Nothing Then
                ' A missing object ends the whole loop, so later fids are not converted and the
                ' repaint below does not run.
                Exit Sub
            End If
            If TypeOf blob Is PolyLineBlock Then
                Dim lineps(1) As PointDouble, Fillps() As PointDouble = Nothing, Midps() As PointDouble = Nothing
                lineps(0) = DirectCast(blob, PolyLineBlock).ps(0)
                lineps(1) = DirectCast(blob, PolyLineBlock).ps(1)
                Dim width As Integer = GetHJDWidth(GetPubId(type))
                ' Straight pieces keep their centre end points and only get a new outline width.
                GraphySizeClass.GetGirderPs(lineps(0), lineps(1), width / 2, Midps, Fillps)
                ApendHJD(Midps, Fillps, type)
            Else
                Dim aa As New ArcBlock
                aa = CType(blob, ArcBlock)
                ' Arc centre and radius are recovered from the arc's bounding rectangle.
                Dim newOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(aa.DblMbr)
                Dim newRadius As Double = ComponentMath.GetRadiusByMbr(aa.DblMbr)

                ' Stored arc angles are mirrored and swapped before reuse. For example, start 30
                ' and end 120 become start 240 and end 330.
                Dim StartAngle1 As Double = 360 - aa.EndAng
                Dim EndAngle1 As Double = 360 - aa.StartAng
                Dim Ply As Integer = GetHJDWidth(GetPubId(type))
                ApendArcHJD(newOriginPt, newRadius, StartAngle1, EndAngle1, Ply / 2, type)
            End If
            Delete(RealHJDCNO, fid)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Returns the tool to point picking and clears Curtypes, the trace, the preview flag and Ps
    ''' together, so segment indexes and arc inputs start fresh.
    ''' </summary>
    Private Sub SetInitState()
        Curtypes = Nothing
        CadObj.SetTool(ToolInfo.Input, Nothing, True)
        CadObj.SetTipInfo(TipType.Ready, "", "")
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
        MouseMoveFlag = False
        ReDim Ps(1)
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Appends a new straight component from pt1 to pt2. The outline comes from this class's
    ''' GetGirderPs, so it follows the alignment chosen in the attribute form.
    ''' </summary>
    Public Sub DrawGirder(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim FillGirderPs() As PointDouble = Nothing
        Dim MidGirderPs() As PointDouble = Nothing
        Dim width As Integer = GetHJDWidth(GetPubId(type))
        GetGirderPs(pt1, pt2, width / 2, MidGirderPs, FillGirderPs)
        ' With no alignment chosen, GetGirderPs leaves the outline unset, so nothing is appended.
        If HJDAttribute.ComboLeftWidth.Text = "" Then
            Return
        End If
        ApendHJD(MidGirderPs, FillGirderPs, type)
    End Sub
    ''' <summary>
    ''' Builds the offset centre line and a closed five-point outline for pt1 to pt2. Here width is
    ''' half the strip width. The alignment combo decides how far each line is moved sideways.
    ''' </summary>
    Public Sub GetGirderPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByRef MidGirderPs() As PointDouble, ByRef FillGirderPs() As PointDouble)
        ReDim MidGirderPs(1)
        ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1
        MidGirderPs(1) = pt2

        Dim FillGirderPs2(1) As PointDouble
        Dim FillGirderPs3(1) As PointDouble
        FillGirderPs2(0) = pt1
        FillGirderPs2(1) = pt2
        FillGirderPs3(0) = pt1
        FillGirderPs3(1) = pt2

        ' Without an alignment, the form is shown again and only MidGirderPs is filled.
        If HJDAttribute.ComboLeftWidth.Text = "" Then
            HJDAttribute.Show()
            Return
        End If
        ' Centred: the centre line stays in place and the edges sit at +width and -width.
        If HJDAttribute.ComboLeftWidth.Text = "居中" Then
            MoveByCross(MidGirderPs(0), MidGirderPs(1), 0)
            MoveByCross(FillGirderPs2(0), FillGirderPs2(1), width)
            MoveByCross(FillGirderPs3(0), FillGirderPs3(1), -width)
        ElseIf HJDAttribute.ComboLeftWidth.Text = "靠右" Then
            MoveByCross(MidGirderPs(0), MidGirderPs(1), width)
            MoveByCross(FillGirderPs2(0), FillGirderPs2(1), width * 2)
            MoveByCross(FillGirderPs3(0), FillGirderPs3(1), 0)
        ElseIf HJDAttribute.ComboLeftWidth.Text = "靠左" Then
            MoveByCross(MidGirderPs(0), MidGirderPs(1), -width)
            MoveByCross(FillGirderPs2(0), FillGirderPs2(1), 0)
            MoveByCross(FillGirderPs3(0), FillGirderPs3(1), -width * 2)
        Else
            ' Any other choice uses HJDAttribute.Param as an edge offset. For example, width 100
            ' and Param 50 give a centre at 50 and edges at 150 and -50.
            MoveByCross(MidGirderPs(0), MidGirderPs(1), width - CInt(HJDAttribute.Param))
            MoveByCross(FillGirderPs2(0), FillGirderPs2(1), width * 2 - CInt(HJDAttribute.Param))
            MoveByCross(FillGirderPs3(0), FillGirderPs3(1), -CInt(HJDAttribute.Param))
        End If
        ' The outline runs along one edge, back along the other, and closes on its first point.
        FillGirderPs(0) = FillGirderPs2(0)
        FillGirderPs(1) = FillGirderPs2(1)
        FillGirderPs(2) = FillGirderPs3(1)
        FillGirderPs(3) = FillGirderPs3(0)
        FillGirderPs(4) = FillGirderPs2(0)
    End Sub
    ''' <summary>
    ''' Width lookup by public id. It is shared so that other code can call it without a tool
    ''' instance.
    ''' </summary>
    Public Shared Function GetHJDWidth(ByVal pubid As Integer) As Integer
        Return GraphySizeClass.GetHJDWidth(pubid)
    End Function
    ''' <summary>
    ''' Redraws a straight component's outline and label at the width of type. It stops quietly if
    ''' the object, its item or its property row cannot be read.
    ''' </summary>
    Public Sub OffGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As PointDouble, ByVal type As Integer)
        Dim blob As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If blob Is Nothing Then
            Return
        End If
        Dim IsProper As Integer = 0
        Dim pt1 As New PointDouble, InPro1Pt As String = "", pt2 As New PointDouble, InProPt2 As String = ""


        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim havid As Integer = rec.status
        Dim lenPropid, lenitem As Integer
        lenPropid = 0
        lenitem = 0
        Dim lcheck As Boolean = Getlay_cpt_itemIds(havid, lenPropid, 0, 0, lenitem)
        If Not lcheck Then
            Exit Sub
        End If
        Dim lrecde As Boolean = Getlay_cpt_property(lenPropid, pt1, InPro1Pt, pt2, InProPt2, Nothing, Nothing, IsProper)
        If Not lrecde Then
            Exit Sub
        End If

        If TypeOf (blob) Is PolyLineBlock Then
            Dim line As PolyLineBlock = DirectCast(blob, PolyLineBlock)
            Dim pt3 As PointDouble = line.ps(0)
            Dim pt4 As PointDouble = line.ps(1)
            ' GetLinePoint is given the centre line and OffLength, with outpt as the result point.
            ComponentMath.GetLinePoint(pt3, pt4, OffLength, outpt)
            EditGirder(fno, fid, pt3, pt4, type, IsProper, InPro1Pt, InProPt2)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the outline of a straight piece from its centre ends and edits all three objects in
    ''' place through EditL. The height strings are not read.
    ''' </summary>
    Private Sub EditGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal IsProper As Integer, ByVal upHeigth1 As String, ByVal upheigth2 As String)
        Dim FillGirderPs2() As PointDouble = Nothing
        Dim MidGirderPs() As PointDouble = Nothing
        Dim width As Integer = GetHJDWidth(GetPubId(type))
        GraphySizeClass.GetGirderPs(pt1, pt2, width / 2, MidGirderPs, FillGirderPs2)
        EditL(MidGirderPs, FillGirderPs2, fno, fid, type)
    End Sub
    ''' <summary>
    ''' Creates a property row with the given flag and values and an item row pointing to it, using
    ''' three fresh ids. It returns the item id that components store in rec.status.
    ''' </summary>
    Public Function ApendHJDParam(ByVal IsProper As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String) As Integer
        Dim lLayParamNo As Integer = GetLay_cpt_itemNextId()
        Dim lProNo As Integer = GetLay_cpt_propertyNextId()
        Dim lIteNo As Integer = GetLay_ParamNextId()
        Insertlay_cpt_item(lLayParamNo, lProNo, 0, 0, lIteNo)
        Insertlay_cpt_property(lProNo, IsProper, upheight1, upheight2, downheight, Nothing, 0, 0, 0, 0)
        Return lLayParamNo
    End Function
    ''' <summary>
    ''' Appends a copy of component fid with a new fid and type, copying its parameters through
    ''' EditLayParam. The label reuses the pen of the existing label, so a label object must exist
    ''' on fno + 2.
    ''' </summary>
    Private Sub ChangeNameHJD(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim one As String = ""
        Dim IsProAttr As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.status = IsProAttr
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.caption = GetNameByType(type)
        Dim Pen As Integer = GetLayPenCode(type)
        AddLines(fno, rec, CadObj, ps1, Pen, 0)
        AddLines(fno + 1, rec, CadObj, ps2, Pen, Pen)
        Dim blob As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        AddLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), GetHJDWidth(GetPubId(rec.type)), blob.PenCode)
    End Sub

    ''' <summary>
    ''' Appends a new straight component: centre line points ps1, outline ps2 and a label along ps1,
    ''' all under one new fid.
    ''' </summary>
    Private Sub ApendHJD(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim one As String = ""
        ' New straight pieces start with flag 1 and empty end values.
        Dim IsProAttr As Integer = ApendHJDParam(1, one, one, "")
        Dim rec As New GraphyRec
        rec.status = IsProAttr
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.caption = GetNameByType(type)
        Dim Pen As Integer = GetLayPenCode(type)
        AddLines(RealHJDCNO, rec, CadObj, ps1, Pen, 0)
        AddLines(RealHJDCNO1, rec, CadObj, ps2, Pen, Pen)
        AddLineFont(RealHJDFCNO, rec, CadObj, ps1(0), ps1(1), GetHJDWidth(GetPubId(rec.type)), Pen)
    End Sub

    ''' <summary>
    ''' Rebuilds, in place, every component of each type linked to pubid, using that id's current
    ''' width. Fids and parameters are kept and only geometry and labels are refreshed.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim sporadicCNOS() As Integer = Nothing
        Dim types() As Integer = Nothing
        GetTypebyPubId(pubid, sporadicCNOS, types)
        If types Is Nothing Then
            Return
        End If
        Dim fids() As Integer = Nothing
        Dim fidsAllValue() As Integer = Nothing
        For i As Integer = 0 To types.Length - 1
            ' sporadicCNOS and types are parallel arrays. Entry i gives both the layer and the
            ' type to scan.
            Dim LayerCNO As Integer = GetRealCNO(sporadicCNOS(i), HJDCNO)
            GetFidsByType(LayerCNO, CadObj, types(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            For j As Integer = 0 To fids.Length - 1
                If fidsAllValue Is Nothing Then
                    ReDim fidsAllValue(0)
                Else
                    ReDim Preserve fidsAllValue(fidsAllValue.Length)
                End If
                fidsAllValue(fidsAllValue.Length - 1) = fids(j)

                Dim blob As GraphicsBlock = CadObj.GetObjValue(LayerCNO, fids(j))
                If blob Is Nothing Then
                    Continue For
                End If
                ' Every object of this pubid gets the same width, whatever its own type.
                Dim width As Integer = GetHJDWidth(pubid)
                If TypeOf blob Is PolyLineBlock Then
                    Dim MidGirderPs() As PointDouble = Nothing
                    Dim FillGirderPs() As PointDouble = Nothing
                    GraphySizeClass.GetGirderPs(DirectCast(blob, PolyLineBlock).ps(0), DirectCast(blob, PolyLineBlock).ps(1), width / 2, FillGirderPs, MidGirderPs)
                    EditL(FillGirderPs, MidGirderPs, LayerCNO, fids(j), types(i))
                Else
                    Dim newOriginPt As New PointDouble
                    Dim newRadius As Double = 0
                    Dim StartAngle1 As Double = 0
                    Dim EndAngle1 As Double = 0
                    newOriginPt = ComponentMath.GetOriginPtByMbr(DirectCast(blob, ArcBlock).DblMbr)
                    newRadius = ComponentMath.GetRadiusByMbr(DirectCast(blob, ArcBlock).DblMbr)
                    ' The same angle mirroring is used as in ChangeNameCPT, so arcs redraw in the
                    ' same position.
                    StartAngle1 = 360 - DirectCast(blob, ArcBlock).EndAng
                    EndAngle1 = 360 - DirectCast(blob, ArcBlock).StartAng
                    EditArcL(newOriginPt, newRadius, StartAngle1, EndAngle1, width / 2, LayerCNO, fids(j), types(i))
                End If
            Next
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Copies the components of type comptype from paper yPaperId to paper mPaperId. It clears and
    ''' reinitialises the target layers first, then appends each source object from all three layers
    ''' under a new fid.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim fnos(2) As Integer
        ' Target layers are cleared before copying, so running this twice does not produce
        ' duplicates.
        fnos(0) = CadObj.GetRealFno(mPaperId, HJDCNO)
        fnos(1) = CadObj.GetRealFno(mPaperId, HJDCNO1)
        fnos(2) = CadObj.GetRealFno(mPaperId, HJDFCNO)
        Dim pen As Integer = GetLayPenCode(comptype)
        ClearLayer(fnos, pen, CadObj)
        InitLayer("梁板墙后浇带", mPaperId)

        Dim comNameAllValue() As String = Nothing
        Dim types() As Integer = Nothing
        ' CopyCom returns names and types as parallel arrays, so types(i) belongs to
        ' comNameAllValue(i).
        CopyCom(yPaperId, mPaperId, comptype, comNameAllValue, types)

        Dim layerOne As Integer = 0
        Dim layerCTwo As Integer = 0
        layerOne = CadObj.GetRealFno(yPaperId, HJDCNO)
        layerCTwo = CadObj.GetRealFno(mPaperId, HJDCNO)
        If comNameAllValue Is Nothing Then
            Return
        End If
        For i As Integer = 0 To comNameAllValue.Length - 1
            Dim fids() As Integer = Nothing
            ' Objects are matched by component name in field 2 of the source centre layer.
            CadObj.GetFidsByField(layerOne, fids, 2, comNameAllValue(i))
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            Dim type As Integer = types(i)
            Dim rec As New GraphyRec
            rec.caption = GetNameByType(type)
            rec.type = type
            For j As Integer = 0 To fids.Length - 1
                Dim havid1 As Integer = 0
                Dim oldfid As Integer = fids(j)
                Dim newfid As Integer = ProjFid.NextVal()
                ' Each copy gets its own parameter item copied from the source, so editing the
                ' copy leaves the original's item unchanged.
                havid1 = EditLayParam(CadObj, layerOne, oldfid, 0, 0)
                rec.status = havid1
                rec.fid = newfid
                Dim blowOne As GraphicsBlock = CadObj.GetObjValue(layerOne, oldfid)
                CadObj.AppendObject(layerCTwo, blowOne, rec)

                ' Outline and label are read and written at +1 and +2 from the centre layer, under
                ' the same new fid and record.
                blowOne = CadObj.GetObjValue(layerOne + 1, oldfid)
                CadObj.AppendObject(layerCTwo + 1, blowOne, rec)

                blowOne = CadObj.GetObjValue(layerOne + 2, oldfid)
                CadObj.AppendObject(layerCTwo + 2, blowOne, rec)
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Rewrites arc component fid in place at half width Ply: the centre arc, the outline union of
    ''' inner and outer arcs with end lines, and the label. Its parameters are copied through
    ''' EditLayParam.
    ''' </summary>
    Public Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim IsProAttr As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = IsProAttr
        rec.caption = GetNameByType(type)
        EditArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle)
        Dim lineblock(1) As PolyLineBlock
        Dim pt1() As PointDouble = Nothing
        Dim pt2() As PointDouble = Nothing
        ' The inner and outer radii are Radius - Ply and Radius + Ply, the same as in ApendArcHJD,
        ' so redraws match newly created arcs.
        ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, pt1)
        ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, pt2)
        lineblock(0) = LineObj(pt1(0), pt2(0))
        lineblock(1) = LineObj(pt1(1), pt2(1))
        Dim bolbs(1) As ArcBlock
        bolbs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
        bolbs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
        EditUnion(fno + 1, rec, CadObj, lineblock, bolbs)

        Dim font As New TextObjectBlock
        font.TextStr = rec.caption
        font.TextSize = FontSize
        ' The label is placed FontSize-based 200 + Ply from the arc. For example, Ply 100 gives an
        ' offset of 300.
        CalcArcLabPos(font, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
        CadObj.EditObject(fno + 2, rec.fid, font, rec)
    End Sub
    ''' <summary>
    ''' Rewrites straight component fid in place with centre points ps1 and five-point outline ps2,
    ''' copying its parameters through EditLayParam.
    ''' </summary>
    Public Sub EditL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim IsProAttr As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = fid
        rec.type = type
        rec.status = IsProAttr
        rec.caption = GetNameByType(type)
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        ' The label follows the outline edge whose start has the larger Y, with the larger-X end
        ' passed first. Text direction therefore does not depend on which way the piece was drawn.
        If ps2(0).Y > ps2(3).Y Then
            If ps2(0).X > ps2(1).X Then
                EditFont(fno + 2, rec, CadObj, ps2(0), ps2(1))
            Else
                EditFont(fno + 2, rec, CadObj, ps2(1), ps2(0))
            End If
        Else
            If ps2(2).X > ps2(3).X Then
                EditFont(fno + 2, rec, CadObj, ps2(2), ps2(3))
            Else
                EditFont(fno + 2, rec, CadObj, ps2(3), ps2(2))
            End If
        End If
    End Sub

End Class
