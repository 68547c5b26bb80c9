' Lets the user place 腰线 components on a CAD canvas and keeps their drawings in step with the
' component parameter data. Init picks a drawing style: 1 is a straight polyline, 2 is a
' three-point arc, and 3 is two endpoints plus a radius point. After that, LeftClick, TextEnter
' and MouseMove collect trace points into parallel arrays and draw rubber-band previews, and
' RightClick or the final arc click turns them into real objects. Each placed piece is written as
' a base line or arc, a widened outline and a text label that share one GraphyRec fid, plus a
' parameter record holding its direction angle. ReDraw, Delete and CopyObj address those three
' objects as fno, fno+1 and fno+2, and SetInitState must run after each finished piece to clear
' the trace.
Imports CadLib
Imports Func
Public Class YXClass : Inherits BaseComponet
    ''' <summary>
    ''' Base layer numbers for the base line or arc, the outline and the label. The Real* fields
    ''' below map them to the actual layer numbers through GetRealCNO.
    ''' </summary>
    Public Shared YXCNO As Integer = 832
    Public Shared YXCNO1 As Integer = 833
    Public Shared YXFCNO As Integer = 834
    ''' <summary>
    ''' Computed once when the instance is built, so every later Add*, GetObjValue and visibility
    ''' call in this instance uses these mapped values.
    ''' </summary>
    Public RealYXCNO As Integer = GetRealCNO(YXCNO)
    Public RealYXCNO1 As Integer = GetRealCNO(YXCNO1)
    Public RealYXFCNO As Integer = GetRealCNO(YXFCNO)
    ''' <summary>
    ''' Closed outline of the current style-1 preview in real coordinates, rebuilt by SetPs on each
    ''' mouse move and drawn with srcPen.
    ''' </summary>
    Private SrcPs() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Curtypes, Angles and TracePs are parallel arrays with one entry per point clicked or typed
    ''' in style 1. Entry k holds the component type, the direction angle and the position recorded
    ''' at that point.
    ''' </summary>
    Private Curtypes() As Integer = Nothing
    Private Angles() As Double = Nothing
    Private TracePs() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Pen for the preview outline and the fallback rectangle. Init replaces it with the colour
    ''' chosen in the property panel.
    ''' </summary>
    Dim srcPen As Pen = System.Drawing.Pens.White
    Public length As Integer
    ''' <summary>
    ''' Drawing style returned by DrawStyleDlg; 1, 2 and 3 select the branches in LeftClick,
    ''' MouseMove and RightClick, and any other value does nothing there.
    ''' </summary>
    Dim style As Integer = 0
    ''' <summary>
    ''' In style 2 this turns the arc preview on once two points exist. In style 3 it also switches
    ''' LeftClick from collecting the two endpoints to finishing the arc with the third point.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' The two arc endpoints captured in style 3, read later by MouseMove, LeftClick and
    ''' CalArcInfo.
    ''' </summary>
    Private Ps(1) As CadLib.PointDouble
    ''' <summary>
    ''' A component row must be selected first; otherwise the user is told and the tool resets
    ''' through KeyPress. If the style dialog is cancelled the method returns before any layer or
    ''' tool setup, and style keeps its earlier value.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先增加构件")
            KeyPress(0)
            Exit Sub
        End If
        Dim myDrawStyleDlg As New DrawStyleDlg
        If myDrawStyleDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
        Else
            Exit Sub
        End If
        style = myDrawStyleDlg.Style
        InitLayer("腰线")
        ' All three layers are made visible together so the base, outline and label of every piece
        ' appear at once.
        ReDim CNOArry(2)
        CNOArry(0) = RealYXCNO
        CNOArry(1) = RealYXCNO1
        CNOArry(2) = RealYXFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        srcPen = GetSrcPenColor(g_ProperParam.ComboClass.Text)
        CadObj.Repaint(1)
        GirderAttribute.Show()
        ' Puts the canvas into point-picking mode and clears any leftover trace before the first
        ' click.
        SetInitState()
    End Sub
    ''' <summary>
    ''' Finishes a style-1 polyline. With fewer than two trace points, or in the arc styles, a right
    ''' click just resets the tool through KeyPress(0).
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            If CadObj.TraceReal.Length >= 2 Then
                Dim rePs As ArrayList = Nothing
                ' Converts the clicked centre points into pairs of offset segment endpoints,
                ' shifted according to the alignment chosen in the girder attribute panel.
                GetLinePtByMLR(Me.Curtypes, Me.TracePs, rePs)
                If rePs Is Nothing Then KeyPress(0) : Exit Sub
                ' Starts a new canvas step before the segments are appended, so all pieces from
                ' this right click are grouped under it.
                CadObj.NewStep()
                Dim i As Integer
                Dim aa1 As CadLib.PointDouble = Nothing
                Dim aa2 As CadLib.PointDouble = Nothing
                ' rePs holds two points per segment. With three clicked points it holds four
                ' entries, so i takes the values 0 and 2 and segments 1 and 2 are drawn.
                For i = 0 To rePs.Count - 1 Step 2
                    aa1 = CType(rePs(i), CadLib.PointDouble)
                    aa2 = CType(rePs(i + 1), CadLib.PointDouble)
                    ' Pairs that are empty or that collapse to one point would give a zero-length
                    ' outline, so they are skipped.
                    If ComponentMath.IsPtDblNothing(aa1) Or ComponentMath.IsPtDblNothing(aa2) Then Continue For
                    If ComponentMath.IsSamePoint(aa1, aa2) Then Continue For
                    ' Segment i\2 uses the type and angle recorded at its end point (index i\2+1),
                    ' because entry 0 of those arrays belongs to the first click, where no segment
                    ' exists yet.
                    DrawYX(aa1, aa2, Me.Curtypes(i \ 2 + 1), Me.Angles(i \ 2 + 1))
                Next
                CadObj.Repaint(1)
                SetInitState()
            Else
                KeyPress(0)
                Exit Sub
            End If
        Else
            KeyPress(0)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Builds one straight piece between pt1 and pt2. The full width for the type is halved so that
    ''' GetGirderPs offsets each side by half of it, then ApendYX writes the objects.
    ''' </summary>
    Public Sub DrawYX(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal type As Integer, ByVal Angle As Double)
        Dim ps1() As CadLib.PointDouble = Nothing
        Dim ps2() As CadLib.PointDouble = Nothing
        Dim Width As Integer = GraphySizeClass.GetYXWidth(type)
        GraphySizeClass.GetGirderPs(pt1, pt2, CInt(Width / 2), ps1, ps2)
        ApendYX(ps1, ps2, type, Angle)
    End Sub
    ''' <summary>
    ''' Writes three linked rows in the parameter tables: an item row that points at a new property
    ''' id and a new param id, a param row named 方向 that holds the angle, and an empty property row.
    ''' It returns the item id, which callers store in gr.status to tie the drawing to these rows.
    ''' </summary>
    Public Function ApendYXParam(ByVal Angle As Double) As Integer
        Dim icpt_itemid As Integer = LayParamClass.GetLay_cpt_itemNextId
        Dim cpt_propertyid As Integer = LayParamClass.GetLay_cpt_propertyNextId
        Dim paramid As Integer = LayParamClass.GetLay_ParamNextId
        ' All three ids are read before any insert, so the item row can reference the property and
        ' param rows that are inserted after it.
        LayParamClass.Insertlay_cpt_item(icpt_itemid, cpt_propertyid, 0, 0, paramid)
        LayParamClass.Insertlay_Param(paramid, 1, "方向", ComponentMath.CTDbl(Angle))
        LayParamClass.Insertlay_cpt_property(cpt_propertyid, 1, "", "", "", "", 0, 0, 0, 0)
        Return icpt_itemid
    End Function
    ''' <summary>
    ''' Rebuilds an existing straight piece under a new type. EditLayParam reuses the parameter data
    ''' of the old object, and a new fid is drawn so the new objects can coexist with the old ones
    ''' until the caller deletes them.
    ''' </summary>
    Private Sub ChangeNameYX(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, ByVal type As Integer)
        Dim paramid As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim gr As New CadLib.GraphyRec
        gr.fid = ProjFid.NextVal
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim width As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type))
        AddLines(RealYXCNO, gr, CadObj, ps1, PenCode, 0)
        AddLines(RealYXCNO1, gr, CadObj, ps2, PenCode, PenCode)
        ' The label's pen code is read from the old label on fno+2, so the retyped label keeps
        ' that pen and not the type's default. This is why ChangeNameCPT deletes the old objects
        ' only after this call.
        Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        AddLineFont(RealYXFCNO, gr, CadObj, ps1(0), ps1(1), width, pgb.PenCode)
    End Sub

    ''' <summary>
    ''' Appends a new straight piece: the two-point base line ps1, the outline ps2 and a label along
    ''' ps1. All three use the same GraphyRec and therefore share one fid and one parameter id.
    ''' </summary>
    Private Sub ApendYX(ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, ByVal type As Integer, ByVal Angle As Double)
        Dim paramid As Integer = ApendYXParam(Angle)
        Dim gr As New CadLib.GraphyRec
        gr.fid = ProjFid.NextVal
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim width As Integer = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type))
        ' The base line is added with 0 as its last pen argument, while the outline gets PenCode
        ' for both pen arguments.
        AddLines(RealYXCNO, gr, CadObj, ps1, PenCode, 0)
        AddLines(RealYXCNO1, gr, CadObj, ps2, PenCode, PenCode)
        ' The label is placed along the base line and sized with the girder width of the type's
        ' pub id.
        AddLineFont(RealYXFCNO, gr, CadObj, ps1(0), ps1(1), width, PenCode)
    End Sub
    ''' <summary>
    ''' Closes the attribute panel and removes any preview drawing, so nothing from this tool stays
    ''' on screen after switching tools.
    ''' </summary>
    Public Overrides Sub Leave()
        GirderAttribute.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Every key press, and every internal call with 0, cancels the current input through
    ''' ResetState.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Handles a click after the canvas has already added the point to CadObj.TraceReal, so the
    ''' newest point is always TraceReal's last element.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.SetTipInfo(CadLib.TipType.Normal, "", "")
            ' When Curtypes is Nothing (the first click after SetInitState), all three parallel
            ' arrays are recreated with one slot. Otherwise each grows by one, which keeps their
            ' lengths equal.
            If Me.Curtypes Is Nothing Then
                ReDim Me.Curtypes(0)
                ReDim Me.TracePs(0)
                ReDim Me.Angles(0)
            Else
                ReDim Preserve Me.TracePs(UBound(Me.TracePs) + 1)
                ReDim Preserve Me.Curtypes(UBound(Me.Curtypes) + 1)
                ReDim Preserve Me.Angles(UBound(Me.Angles) + 1)
            End If
            Me.Curtypes(UBound(Me.Curtypes)) = GetCurType()
            ' For a third click, TraceReal has 3 entries, so TracePs gets TraceReal(2) and Angles
            ' gets GetYXAngle(TraceReal(1), TraceReal(2)). The first point's angle is 0 because it
            ' has no segment.
            Me.TracePs(UBound(Me.TracePs)) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Dim Angle1 As Double = 0
            If CadObj.TraceReal.Length = 1 Then
                Angle1 = 0
            Else
                Angle1 = GetYXAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            End If
            Me.Angles(UBound(Me.Angles)) = Angle1
        ElseIf style = 2 Then
            If CadObj.TraceReal.Length = 1 Then
                CadObj.SetTipInfo(CadLib.TipType.NomalTip, "请输入中间一点", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                CadObj.SetTipInfo(CadLib.TipType.NomalTip, "输入第三点", "")
                ' From the second point on, MouseMove previews the circle through the two fixed
                ' points and the cursor.
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length = 3 Then
                Dim Originpt As New CadLib.PointDouble
                Dim Radius As Double = 0
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                ' If no circle can be fitted through the three points, the click is ignored and
                ' the trace is kept, so the user is not reset.
                If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Originpt, Radius, StartAngle, EndAngle) = False Then Exit Sub
                Dim width As Integer = GraphySizeClass.GetYXWidth(GetCurType)
                width = CInt(width / 2)
                ' With exactly three trace points, the indices are 0 and 1, so the direction comes
                ' from the first two points. The outline half-width comes from the current type's
                ' width.
                Dim Angle As Double = GetYXAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2))
                CadObj.NewStep()
                ApendArcYX(Originpt, Radius, StartAngle, EndAngle, width, GetCurType, Angle)
                MouseMoveFlag = False
                CadObj.Repaint(1)
                SetInitState()
            End If
        ElseIf style = 3 Then
            If MouseMoveFlag = False Then
                If CadObj.TraceReal.Length = 1 Then
                    Ps(0) = CadObj.TraceReal(0)
                    CadObj.SetTipInfo(CadLib.TipType.Normal, "请输入第二点", "")
                ElseIf CadObj.TraceReal.Length = 2 Then
                    Ps(1) = CadObj.TraceReal(1)
                    CadObj.SetTipInfo(CadLib.TipType.EditText, "输入半径", "")
                    MouseMoveFlag = True
                End If
            Else
                If CadObj.TraceReal.Length = 3 Then
                    ' The radius and centre are derived from the two stored endpoints and the
                    ' third point, and CalArcInfo then orders the start and end angles.
                    Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
                    Dim Originpt As CadLib.PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                    Dim startAngle As Double = 0
                    Dim EndAngle As Double = 0
                    CalArcInfo(Originpt, Radius, CadObj.TraceReal(2), startAngle, EndAngle)
                    Dim width As Integer = GraphySizeClass.GetYXWidth(GetCurType)
                    width = CInt(width / 2)
                    CadObj.NewStep()
                    Dim Angle As Double = GetYXAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2))
                    ApendArcYX(Originpt, Radius, startAngle, EndAngle, width, GetCurType, Angle)
                    MouseMoveFlag = False
                    CadObj.Repaint(1)
                    SetInitState()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns a segment into a direction value: the line angle is taken from pt2 back to pt1 and
    ''' then 90 is subtracted. For example, a line angle of 180 gives 90.
    ''' </summary>
    Public Shared Function GetYXAngle(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Double
        Dim Angle1 As Double = ComponentMath.GetLineAngle(pt2, pt1)
        Angle1 = Angle1 - 90
        Return Angle1
    End Function
    ''' <summary>
    ''' Removes every object of one piece by taking the base, outline and label at fno, fno+1 and
    ''' fno+2 under the same fid.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
    ''' <summary>
    ''' A typed value adds the newest trace point to the parallel arrays in the same way as a
    ''' style-1 left click, but only once at least two trace points exist.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If CadObj.TraceReal.Length > 1 Then
            If Me.Curtypes Is Nothing Then
                ReDim Me.Curtypes(0)
                ReDim Me.TracePs(0)
                ReDim Me.Angles(0)
            Else
                ReDim Preserve Me.TracePs(UBound(Me.TracePs) + 1)
                ReDim Preserve Me.Curtypes(UBound(Me.Curtypes) + 1)
                ReDim Preserve Me.Angles(UBound(Me.Angles) + 1)
            End If
            Me.Curtypes(UBound(Me.Curtypes)) = GetCurType()
            Me.TracePs(UBound(Me.TracePs)) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Dim Angle1 As Double = 0
            If CadObj.TraceReal.Length = 1 Then
                Angle1 = 0
            Else
                Angle1 = GetYXAngle(CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            End If
            Me.Angles(UBound(Me.Angles)) = Angle1
        End If
    End Sub
    ''' <summary>
    ''' Draws rubber-band previews. Style 1 shows the offset outline and a footprint marker at the
    ''' cursor, and the arc styles show the arc through the fixed points and the cursor.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If style = 1 Then
            If Me.TracePs Is Nothing Then Exit Sub
            ' The recorded points plus the live cursor point are copied into aa, so the preview
            ' never changes TracePs.
            Dim aa(UBound(Me.TracePs) + 1) As CadLib.PointDouble
            Dim ii As Integer
            For ii = 0 To UBound(Me.TracePs)
                aa(ii) = Me.TracePs(ii)
            Next
            aa(aa.Length - 1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Dim rePs1 As ArrayList = Nothing
            ' The preview applies the same alignment offsets as RightClick, so the outline on
            ' screen matches what will be drawn.
            GetLinePtByMLR(Me.Curtypes, aa, rePs1)
            Dim Ps1() As CadLib.PointDouble = Nothing
            ' The paired list is flattened into a polyline. For example, [a,b,b,c] becomes
            ' [a,b,c].
            TranListToPs(rePs1, Ps1)
            If SetPs(Ps1) = False Then Exit Sub
            If Me.SrcPs Is Nothing Then Exit Sub
            DrawSrc(Me.SrcPs, Me.srcPen)
            ' Takes the direction of the last segment (from cursor back to the previous point)
            ' minus 90, the same convention as GetYXAngle, to orient the marker at the cursor.
            Dim Angle As Double = ComponentMath.GetLineAngle(aa(aa.Length - 1), aa(aa.Length - 2))
            Angle = Angle - 90
            DrawArea(rePs1(rePs1.Count - 1), Angle)
        ElseIf style = 2 Then
            If MouseMoveFlag = False Then Exit Sub
            If MouseMoveFlag = False Then
                Exit Sub
            End If
            Dim Originpt As New CadLib.PointDouble
            Dim Radius As Double = 0
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), Originpt, Radius, StartAngle, EndAngle) = False Then Exit Sub
            ' DrawArc works in screen units, so the centre and a point one radius to its left are
            ' both converted to screen coordinates. Their distance becomes the screen radius. For
            ' example, centre (1000,0) with radius 500 uses the point (500,0).
            Dim Srcyy As New CadLib.PointDouble
            Srcyy.X = Originpt.X - Radius
            Srcyy.Y = Originpt.Y
            Originpt = CadObj.RealToSrc(Originpt)
            Srcyy = CadObj.RealToSrc(Srcyy)
            Radius = ComponentMath.CalcDistance(Srcyy, Originpt)
            ComponentMath.DrawArc(Originpt, Radius, StartAngle, EndAngle, CadObj, False)
        ElseIf style = 3 Then
            If MouseMoveFlag = False Then Exit Sub
            Dim pt1 As CadLib.PointDouble = CadObj.SrcToReal(p)
            Dim Radius As Double = ComponentMath.CalRadius(Ps(0), Ps(1), pt1)
            Dim Originpt As CadLib.PointDouble = ComponentMath.CalOriginPt(Ps(0), Ps(1), Radius, pt1)
            Dim startAngle As Double = 0
            Dim EndAngle As Double = 0
            CalArcInfo(Originpt, Radius, pt1, startAngle, EndAngle)
            Dim Srcyy As New CadLib.PointDouble
            Srcyy.X = Originpt.X - Radius
            Srcyy.Y = Originpt.Y
            Originpt = CadObj.RealToSrc(Originpt)
            Srcyy = CadObj.RealToSrc(Srcyy)
            Dim Srcradius As Double = ComponentMath.CalcDistance(Srcyy, Originpt)
            ComponentMath.DrawArc(Originpt, Srcradius, startAngle, EndAngle, CadObj, False)
        End If
    End Sub
    ''' <summary>
    ''' Draws the footprint marker at pt, rotated by angle. Column 4 of the current component row
    ''' decides between a stored custom graphic and a plain rectangle.
    ''' </summary>
    Private Sub DrawArea(ByVal pt As CadLib.PointDouble, ByVal angle As Double)
        Dim zdybh As Integer
        Dim mbr As New CadLib.MBRVar
        Dim t1 As Integer
        Dim PubId As Integer = DBOperationClass.GetPubId(GetCurType())
        zdybh = CType(g_ProperParam.gridComponent.CurrentRow.Cells(4).Value, Integer)
        If ZDYAreaClass.IsZDYArea(zdybh) Then
            Dim xc As Double = 0
            Dim XL As Double = 0
            ZDYAreaClass.GetZDYAreaWidth(PubId, xc, XL)
            Dim ub As CadLib.UnionBlock = Nothing
            ZDYAreaClass.GetZDYgraphy(pt, DBOperationClass.GetPubId(GetCurType), zdybh, angle, ub, -1)
            Dim pgb As CadLib.GraphicsBlock = Nothing
            ' The custom graphic is shifted by (xc - XL) / 2 along the angle before it is drawn.
            LayerObjectClass.GetMoveObj(ub, (xc - XL) / 2, angle, pgb)
            DrawSrc(pgb)
        Else
            ' Builds a closed rectangle of MapInfo(0) by MapInfo(1) centred on pt. With MapInfo
            ' {400, 200} and pt (0,0), the corners are (-200,-100), (200,-100), (200,100) and
            ' (-200,100), and ps(4) repeats the first corner to close it.
            Dim ps(4) As CadLib.PointDouble
            Dim MapInfo() As Integer = Nothing
            DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(GetCurType()), MapInfo)
            ps(0).X = pt.X - (MapInfo(0) / 2)
            ps(0).Y = pt.Y - (MapInfo(1) / 2)
            ps(1).X = pt.X + (MapInfo(0) / 2)
            ps(1).Y = pt.Y - (MapInfo(1) / 2)
            ps(2).X = pt.X + (MapInfo(0) / 2)
            ps(2).Y = pt.Y + (MapInfo(1) / 2)
            ps(3).X = pt.X - (MapInfo(0) / 2)
            ps(3).Y = pt.Y + (MapInfo(1) / 2)
            ps(4) = ps(0)
            ' Each corner is rotated about pt, so the rectangle turns with the segment direction.
            For t1 = 0 To ps.Length - 1
                ComponentMath.RotatePoint(ps(t1), angle, pt)
            Next
            DrawSrc(ps, srcPen)
        End If
    End Sub
    ''' <summary>
    ''' Turns GetLinePtByMLR's paired list into a polyline. It keeps the first element and then the
    ''' second element of each pair. An empty or Nothing list leaves ps as Nothing.
    ''' </summary>
    Private Sub TranListToPs(ByVal rePs As ArrayList, ByRef ps() As CadLib.PointDouble)
        ps = Nothing
        If rePs Is Nothing = False Then
            If rePs.Count = 0 Then Exit Sub
            ReDim ps(0)
            ps(0) = CType(rePs(0), CadLib.PointDouble)
            Dim i As Integer
            For i = 0 To rePs.Count - 1 Step 2
                ReDim Preserve ps(ps.Length)
                ps(ps.Length - 1) = CType(rePs(i + 1), CadLib.PointDouble)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Offsets a clicked centre polyline according to GirderAttribute.ComboLeftWidth and returns
    ''' two points per segment. The count is always 2*(n-1) for n points: one start point, two per
    ''' interior vertex and one end point. Fewer than two points leaves rePs as Nothing, which
    ''' callers treat as nothing to draw.
    ''' </summary>
    Public Sub GetLinePtByMLR(ByVal types() As Integer, ByVal ps() As CadLib.PointDouble, ByRef rePs As ArrayList)
        If ps Is Nothing Then Exit Sub
        If ps.Length = 0 Or ps.Length = 1 Then Exit Sub
        rePs = New ArrayList
        ' An empty alignment box makes the panel show again before its text is read.
        If GirderAttribute.ComboLeftWidth.Text = "" Then GirderAttribute.Show()
        Select Case GirderAttribute.ComboLeftWidth.Text
            ' 居中 keeps the clicked points, so each segment is simply its two clicked endpoints.
            Case "居中"
                Dim i As Integer
                For i = 0 To ps.Length - 2
                    rePs.Add(ps(i))
                    rePs.Add(ps(i + 1))
                Next
            ' 靠右 shifts each segment by half its type's width along the segment angle plus 90. For
            ' example, a width of 240 gives an offset of 120.
            Case "靠右"
                Dim leftw As Integer = CInt(GraphySizeClass.GetGirderWidthBytype(types(0)) / 2)
                Dim lastw As Integer = 0
                ' The start point is offset perpendicular to the first segment only.
                Dim Angle As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle, leftw))
                ' At each interior vertex, the two adjacent offset lines meet at one miter point,
                ' which is added twice so that both segments end and start there.
                For i = 1 To ps.Length - 2
                    leftw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i - 1)) / 2)
                    lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i)) / 2)
                    Dim PtNowOut As CadLib.PointDouble = Nothing
                    ComponentMath.GetLineLineIntOutPt(ps(i - 1), leftw, ps(i + 1), lastw, ps(i), PtNowOut)
                    ' When GetLineLineIntOutPt gives no point, both segments get plain
                    ' perpendicular offsets at the vertex, using the earlier segment's angle with
                    ' their own widths.
                    If ComponentMath.IsPtDblNothing(PtNowOut) Then
                        Angle = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, leftw))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, lastw))
                    Else
                        rePs.Add(PtNowOut)
                        rePs.Add(PtNowOut)
                    End If
                Next
                ' The end point is offset by the last segment's half width.
                lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(ps.Length - 2)) / 2)
                Angle = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle, lastw))
            ' 靠左 mirrors 靠右: it uses angle minus 90 and passes the two lines to
            ' GetLineLineIntOutPt in the opposite order.
            Case "靠左"
                Dim rightw As Integer = CInt(GraphySizeClass.GetGirderWidthBytype(types(0)) / 2)
                Dim lastw As Integer = 0
                Dim Angle As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle, rightw))
                For i = 1 To ps.Length - 2
                    rightw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i - 1)) / 2)
                    lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i)) / 2)
                    Dim PtNowOut As CadLib.PointDouble = Nothing
                    ComponentMath.GetLineLineIntOutPt(ps(i + 1), lastw, ps(i - 1), rightw, ps(i), PtNowOut)
                    If ComponentMath.IsPtDblNothing(PtNowOut) Then
                        Angle = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) - 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, rightw))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, lastw))
                    Else
                        rePs.Add(PtNowOut)
                        rePs.Add(PtNowOut)
                    End If
                Next
                lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(ps.Length - 2)) / 2)
                Angle = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) - 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle, lastw))
            ' Any other text is read as a number and subtracted from each half width. For example,
            ' a width of 240 with 50 typed gives an offset of 70, and a negative result moves the
            ' line to the other side.
            Case Else
                ' Text that is not numeric is replaced by 0 before the CInt calls below, so the
                ' numeric case never sees invalid text.
                If IsNumeric(GirderAttribute.ComboLeftWidth.Text) = False Then GirderAttribute.ComboLeftWidth.Text = "0"
                Dim leftw As Integer = CInt(GraphySizeClass.GetGirderWidthBytype(types(0)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                Dim lastw As Integer = 0
                Dim Angle As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(0), Angle, leftw))
                Dim fstpt1 As New CadLib.PointDouble
                Dim fstpt2 As New CadLib.PointDouble
                Dim laspt1 As New CadLib.PointDouble
                Dim laspt2 As New CadLib.PointDouble
                Dim PtNowOut As CadLib.PointDouble = Nothing
                Dim i As Integer
                ' For each interior vertex, both adjacent segments are shifted by their own
                ' offsets, and the crossing of the two shifted lines becomes the shared corner.
                For i = 1 To ps.Length - 2
                    fstpt1 = ps(i - 1)
                    fstpt2 = ps(i)
                    laspt1 = ps(i)
                    laspt2 = ps(i + 1)
                    leftw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i - 1)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                    lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(i)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                    Angle = ComponentMath.GetLineAngle(fstpt1, fstpt2) + 90
                    fstpt1 = ComponentMath.GetExtendPt(fstpt1, Angle, leftw)
                    fstpt2 = ComponentMath.GetExtendPt(fstpt2, Angle, leftw)
                    Angle = ComponentMath.GetLineAngle(laspt1, laspt2) + 90
                    laspt1 = ComponentMath.GetExtendPt(laspt1, Angle, lastw)
                    laspt2 = ComponentMath.GetExtendPt(laspt2, Angle, lastw)
                    PtNowOut = Nothing
                    PtNowOut = ComponentMath.GetTowLineIntersecPt(fstpt1, fstpt2, laspt1, laspt2)
                    If ComponentMath.IsPtDblNothing(PtNowOut) Then
                        Angle = ComponentMath.GetLineAngle(ps(i - 1), ps(i)) + 90
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, leftw))
                        rePs.Add(ComponentMath.GetExtendPt(ps(i), Angle, lastw))
                    Else
                        rePs.Add(PtNowOut)
                        rePs.Add(PtNowOut)
                    End If
                Next
                lastw = CInt(GraphySizeClass.GetGirderWidthBytype(types(ps.Length - 2)) / 2) - CInt(GirderAttribute.ComboLeftWidth.Text)
                Angle = ComponentMath.GetLineAngle(ps(ps.Length - 2), ps(ps.Length - 1)) + 90
                rePs.Add(ComponentMath.GetExtendPt(ps(ps.Length - 1), Angle, lastw))
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds every piece of the given pub id at the width for graphytype, after its size
    ''' settings change.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim pubids() As Integer = Nothing
        Dim fids() As Integer = Nothing
        DBOperationClass.GetTypebyPubId(pubid, pubids, fids)
        If fids Is Nothing = True Then Exit Sub
        Dim FidsReal() As Integer = Nothing
        Dim i, tempno As Integer
        For i = 0 To fids.Length - 1
            ' Each related type maps to its own real base layer number, and the fids of that type
            ' on that layer are then reshaped one by one.
            tempno = GetRealCNO(pubids(i), YXCNO)
            GetFidsByType(tempno, CadObj, fids(i), FidsReal)
            If FidsReal Is Nothing Then Continue For
            If FidsReal.Length = 0 Then Continue For
            For j = 0 To FidsReal.Length - 1
                Dim Width As Integer = GraphySizeClass.GetYXWidth(pubid, graphytype)
                ReDrawYX(tempno, FidsReal(j), Width, fids(i))
            Next
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Reshapes one piece from its base object: a polyline is rebuilt from its first two points,
    ''' and anything else is handled as an arc.
    ''' </summary>
    Public Sub ReDrawYX(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, ByVal type As Integer)
        Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If pgb Is Nothing Then Exit Sub
        If TypeOf (pgb) Is CadLib.PolyLineBlock Then
            Dim ps2() As CadLib.PointDouble = Nothing
            Dim ps1() As CadLib.PointDouble = Nothing
            GraphySizeClass.GetGirderPs(CType(pgb, CadLib.PolyLineBlock).ps(0), CType(pgb, CadLib.PolyLineBlock).ps(1), CInt(Width / 2), ps1, ps2)
            EditYX(ps1, ps2, fno, fid, type)
        Else
            Dim Originpt As New CadLib.PointDouble
            Dim Radius As Double = 0
            Dim Stangle As Double = 0
            Dim Endangle As Double = 0
            Originpt = ComponentMath.GetOriginPtByMbr(CType(pgb, CadLib.ArcBlock).DblMbr)
            Radius = ComponentMath.GetRadiusByMbr(CType(pgb, CadLib.ArcBlock).DblMbr)
            ' The stored arc angles are converted by subtracting from 360 and swapping start and
            ' end. For example, a stored 30..120 becomes 240..330, the convention that EditArcYX
            ' and ArcObj take.
            Stangle = 360 - CType(pgb, CadLib.ArcBlock).EndAng
            Endangle = 360 - CType(pgb, CadLib.ArcBlock).StartAng
            EditArcYX(Originpt, Radius, Stangle, Endangle, CInt(Width / 2), fno, fid, type)
        End If
    End Sub
    ''' <summary>
    ''' Updates one straight piece with new outline points. If its outline object on fno+1 no longer
    ''' exists, nothing is changed.
    ''' </summary>
    Public Sub EditYX(ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If pgb Is Nothing Then Exit Sub
        Dim paramid As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim gr As New CadLib.GraphyRec
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        ' An outline with PatternCode 7 is replaced: new objects are appended under a new fid and
        ' the old three are deleted. Otherwise the objects are edited in place under the same fid.
        If pgb.PatternCode = 7 Then
            gr.fid = ProjFid.NextVal
            Dim PenCode As Integer = DBOperationClass.GetLayPenCode(type)
            AddLine(fno, gr, ps1(0), ps1(1), PenCode)
            AddLines(fno + 1, gr, CadObj, ps2, PenCode, PenCode)
            ' The label width is taken from the distance between the outline's second and third
            ' points.
            AddLineFont(fno + 2, gr, CadObj, ps1(0), ps1(1), CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))), PenCode)
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        Else
            gr.fid = fid
            EditLine(fno, gr, CadObj, ps1(0), ps1(1))
            EditLines(fno + 1, gr, CadObj, ps2)
            EditLineFont(fno + 2, gr, CadObj, ps1(0), ps1(1), CInt(ComponentMath.CalcDistance(ps2(1), ps2(2))))
        End If
    End Sub
    ''' <summary>
    ''' The arc counterpart of EditYX. Ply is the half-width, so the outline is two arcs at Radius -
    ''' Ply and Radius + Ply joined at both ends by radial lines.
    ''' </summary>
    Public Sub EditArcYX(ByVal Originpt As CadLib.PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If pgb Is Nothing Then Exit Sub
        Dim paramid As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim gr As New CadLib.GraphyRec
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        ' The label text height is fixed at 160. CalcArcLabPos gets 200 + Ply as its last
        ' argument.
        Dim CharHeigth As Integer = 160
        ' As in EditYX, PatternCode 7 leads to replacement under a new fid and deletion of the old
        ' three, and any other value leads to in-place edits.
        If pgb.PatternCode = 7 Then
            Dim PenCode As Integer = DBOperationClass.GetLayPenCode(type)
            gr.fid = ProjFid.NextVal
            AddArc(fno, gr, CadObj, Originpt, Radius, startAngle, EndAngle, PenCode)
            Dim pls(1) As CadLib.PolyLineBlock
            Dim PtInner() As CadLib.PointDouble = Nothing
            Dim PtOut() As CadLib.PointDouble = Nothing
            ' GetArcTowPs returns the two end points of each offset arc. Joining inner to outer at
            ' matching ends closes the outline.
            ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, PtInner)
            ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, PtOut)
            pls(0) = LineObj(PtInner(0), PtOut(0))
            pls(1) = LineObj(PtInner(1), PtOut(1))
            Dim arcs(1) As CadLib.ArcBlock
            arcs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            arcs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            AddUnion(fno + 1, gr, CadObj, pls, arcs, PenCode, PenCode)
            Dim pgbt As New CadLib.TextObjectBlock
            pgbt.TextStr = gr.caption
            pgbt.TextSize = CharHeigth
            CalcArcLabPos(pgbt, Originpt, Radius, startAngle, EndAngle, CharHeigth, 200 + Ply)
            CadObj.AppendObject(fno + 2, pgbt, gr)
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        Else
            gr.fid = fid
            EditArc(fno, gr, CadObj, Originpt, Radius, startAngle, EndAngle)
            Dim pls(1) As CadLib.PolyLineBlock
            Dim PtInner() As CadLib.PointDouble = Nothing
            Dim PtOut() As CadLib.PointDouble = Nothing
            ComponentMath.GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, PtInner)
            ComponentMath.GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, PtOut)
            pls(0) = LineObj(PtInner(0), PtOut(0))
            pls(1) = LineObj(PtInner(1), PtOut(1))
            Dim arcs(1) As CadLib.ArcBlock
            arcs(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
            arcs(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
            EditUnion(fno + 1, gr, CadObj, pls, arcs)
            Dim pgbt As New CadLib.TextObjectBlock
            pgbt.TextStr = gr.caption
            pgbt.TextSize = CharHeigth
            CalcArcLabPos(pgbt, Originpt, Radius, startAngle, EndAngle, CharHeigth, 200 + Ply)
            CadObj.EditObject(fno + 2, gr.fid, pgbt, gr)
        End If

    End Sub
    ''' <summary>
    ''' Orders the start and end angles of a style-3 arc around OriginPt using the stored endpoints
    ''' Ps(0) and Ps(1).
    ''' </summary>
    Private Sub CalArcInfo(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal pt As CadLib.PointDouble, ByRef StartAngle As Double, ByRef EndAngle As Double)
        ' When the angle between the two endpoint directions exceeds 180, the endpoints are
        ' swapped so the arc runs the other way round.
        Dim tempAngle As Double = ComponentMath.GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        If tempAngle > 180 Then
            StartAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = ComponentMath.GetLineAngle(Ps(0), OriginPt)
            EndAngle = ComponentMath.GetLineAngle(Ps(1), OriginPt)
        End If
        ' EndAngle is kept above StartAngle by adding 360. For example, start 300 and end 30
        ' become 300 and 390.
        If EndAngle < StartAngle Then
            EndAngle = EndAngle + 360
        End If
    End Sub
    ''' <summary>
    ''' Copies this component's pieces from paper yPaperId to mPaperId. The target layers are
    ''' cleared and set up again, the components are copied, and then each piece's objects are
    ''' appended to the target under new fids.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim fnos(3) As Integer
        fnos(0) = CadObj.GetRealFno(mPaperId, YXCNO)
        fnos(1) = CadObj.GetRealFno(mPaperId, YXCNO1)
        fnos(2) = CadObj.GetRealFno(mPaperId, YXFCNO)
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ' The three target layers are emptied first, so repeated copies do not stack duplicates.
        LayerObjectClass.ClearLayer(fnos, pencode, CadObj)
        InitLayer("腰线", mPaperId)
        Dim fids() As Integer = Nothing
        Dim types() As Integer = Nothing
        ' CopyCom fills fids and types for the copied components; types(jj) is the type given to
        ' the copies of fids(jj).
        CopyCom(yPaperId, mPaperId, comptype, fids, types)
        Dim fromno As Integer = 0
        Dim tono As Integer = 0
        fromno = CadObj.GetRealFno(yPaperId, YXCNO)
        tono = CadObj.GetRealFno(mPaperId, YXCNO)
        Dim yxtype() As Integer = Nothing
        If fids Is Nothing Then Exit Sub
        For jj = 0 To fids.Length - 1
            yxtype = Nothing
            ' Finds the pieces on the source base layer whose field 2 equals the component fid.
            CadObj.GetFidsByField(fromno, yxtype, 2, fids(jj))
            If yxtype Is Nothing Then Continue For
            If yxtype.Length = 0 Then Continue For
            Dim tytype As Integer = types(jj)
            Dim gr As New CadLib.GraphyRec
            Dim tycaption As String = DBOperationClass.GetNameByType(tytype)
            gr.type = tytype
            Dim gb1 As CadLib.GraphicsBlock
            Dim paramid As Integer
            For i = 0 To yxtype.Length - 1
                paramid = 0
                Dim fid As Integer = yxtype(i)
                ' Each copied piece gets a new fid and a parameter id from EditLayParam. The same
                ' GraphyRec is then used for its base, outline and label copies so that all three
                ' stay linked.
                Dim nextfid As Integer = ProjFid.NextVal()
                paramid = LayParamClass.EditLayParam(CadObj, fromno, fid, 0, 0)
                gr.status = paramid
                gr.fid = nextfid
                gr.caption = tycaption
                gb1 = CadObj.GetObjValue(fromno, fid)
                If gb1 Is Nothing = False Then CadObj.AppendObject(tono, gb1, gr)
                gb1 = CadObj.GetObjValue(fromno + 1, fid)
                If gb1 Is Nothing = False Then CadObj.AppendObject(tono + 1, gb1, gr)
                gb1 = CadObj.GetObjValue(fromno + 2, fid)
                If gb1 Is Nothing = False Then CadObj.AppendObject(tono + 2, gb1, gr)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Changes the type of the listed pieces. Each one is rebuilt with the new type's width and a
    ''' new fid, and the old objects are deleted afterwards.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        For i = 0 To fids.Length - 1
            fid = fids(i)
            Dim gr As New CadLib.GraphyRec
            Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(RealYXCNO, fid, gr)
            If pgb Is Nothing Then Exit Sub
            If TypeOf (pgb) Is CadLib.PolyLineBlock Then
                Dim ps(1) As CadLib.PointDouble
                ps(0) = CType(pgb, CadLib.PolyLineBlock).ps(0)
                ps(1) = CType(pgb, CadLib.PolyLineBlock).ps(1)
                Dim ps1() As CadLib.PointDouble = Nothing
                Dim ps2() As CadLib.PointDouble = Nothing
                Dim Width As Integer = GraphySizeClass.GetYXWidth(type)
                GraphySizeClass.GetGirderPs(ps(0), ps(1), CInt(Width / 2), ps1, ps2)
                ' Straight pieces are rebuilt from the first two points of the old base line.
                ChangeNameYX(Me.RealYXCNO, fid, ps1, ps2, type)
            Else
                Dim arcbl As New CadLib.ArcBlock
                arcbl = CType(pgb, CadLib.ArcBlock)
                Dim originpt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcbl.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(arcbl.DblMbr)
                Dim Stangle As Double = 360 - arcbl.EndAng
                Dim Endangle As Double = 360 - arcbl.StartAng
                Dim Width As Integer = GraphySizeClass.GetYXWidth(type)
                ChangeNameArcYX(RealYXCNO, fid, originpt, Radius, Stangle, Endangle, CInt(Width / 2), type)
            End If
            ' Deleting only after the rebuild keeps the old label readable, because ChangeNameYX
            ' and ChangeNameArcYX copy its pen code.
            Me.Delete(Me.RealYXCNO, fid)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' The arc version of ChangeNameYX. It reuses the old parameters, takes a new fid, builds the
    ''' base arc, a closed double-arc outline and an arc label, and the label keeps the pen code of
    ''' the old label on fno+2.
    ''' </summary>
    Public Sub ChangeNameArcYX(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim CharHeigth As Integer = 0
        Dim ztstring As String = ""
        Dim paramid As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim gr As New CadLib.GraphyRec
        gr.fid = ProjFid.NextVal
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(gr.type)
        AddArc(RealYXCNO, gr, CadObj, OriginPt, Radius, StartAngle, EndAngle, PenCode)
        Dim pls(1) As CadLib.PolyLineBlock
        Dim PtInner() As CadLib.PointDouble = Nothing
        Dim PtOut() As CadLib.PointDouble = Nothing
        ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, PtInner)
        ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, PtOut)
        pls(0) = LineObj(PtInner(0), PtOut(0))
        pls(1) = LineObj(PtInner(1), PtOut(1))
        Dim arcs(1) As CadLib.ArcBlock
        arcs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arcs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealYXCNO1, gr, CadObj, pls, arcs, PenCode, PenCode)
        Dim pgb As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        AddArcFont(RealYXFCNO, gr, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, pgb.PenCode)
    End Sub
    ''' <summary>
    ''' Appends a new arc piece from scratch. A new parameter record holds Angle, and the base arc,
    ''' the outline union of two offset arcs and two radial end lines, and the label share one fid.
    ''' </summary>
    Public Sub ApendArcYX(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer, ByVal Angle As Double)
        Dim CharHeigth As Integer = 0
        Dim ztstring As String = ""
        Dim paramid As Integer = ApendYXParam(Angle)
        Dim gr As New CadLib.GraphyRec
        gr.fid = ProjFid.NextVal
        gr.type = type
        gr.status = paramid
        gr.caption = DBOperationClass.GetNameByType(type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(gr.type)
        AddArc(RealYXCNO, gr, CadObj, OriginPt, Radius, StartAngle, EndAngle, PenCode)
        Dim pls(1) As CadLib.PolyLineBlock
        Dim PtInner() As CadLib.PointDouble = Nothing
        Dim PtOut() As CadLib.PointDouble = Nothing
        ComponentMath.GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, PtInner)
        ComponentMath.GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, PtOut)
        ' Each radial line joins an inner arc end to the matching outer arc end, closing the
        ' outline between the two arcs.
        pls(0) = LineObj(PtInner(0), PtOut(0))
        pls(1) = LineObj(PtInner(1), PtOut(1))
        Dim arcs(1) As CadLib.ArcBlock
        arcs(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arcs(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealYXCNO1, gr, CadObj, pls, arcs, PenCode, PenCode)
        AddArcFont(RealYXFCNO, gr, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, PenCode)
    End Sub
    ''' <summary>
    ''' Builds the closed preview outline for polyline Ps. Points on one side fill SrcPs from index
    ''' 0 upwards, points on the other side fill it from the end downwards, and the last slot
    ''' repeats SrcPs(0). Fewer than two points returns False, and the caller then skips drawing.
    ''' </summary>
    Private Function SetPs(ByVal Ps() As CadLib.PointDouble) As Boolean
        If Ps Is Nothing Then Return False
        If Ps.Length < 2 Then Return False
        ' 2n+1 slots for n points: n per side plus the closing point. Vertex k goes to index k on
        ' one side and to index 2n-1-k on the other.
        Me.SrcPs = New CadLib.PointDouble((Ps.Length * 2 + 1) - 1) {}
        Dim yy(1) As CadLib.PointDouble
        ' One segment gives a rectangle with 5 points: start and end offset by +width, then end
        ' and start offset by -width, then the start again.
        If Ps.Length = 2 Then
            Dim width As Integer = 0
            width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(GetCurType()))
            width = CInt(width / 2)
            yy(0) = Ps(0) : yy(1) = Ps(1)
            ComponentMath.MoveByCross(yy(0), yy(1), width)
            SrcPs(0) = yy(0) : SrcPs(1) = yy(1)
            yy(0) = Ps(0) : yy(1) = Ps(1)
            ComponentMath.MoveByCross(yy(0), yy(1), -width)
            SrcPs(SrcPs.Length - 2) = yy(0) : SrcPs(SrcPs.Length - 3) = yy(1)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
        Else
            Dim width As Integer = 0
            width = GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(GetCurType()))
            width = CInt(width / 2)
            yy(0) = Ps(0) : yy(1) = Ps(1)
            ComponentMath.MoveByCross(yy(0), yy(1), width)
            SrcPs(0) = yy(0)
            yy(0) = Ps(0) : yy(1) = Ps(1)
            ComponentMath.MoveByCross(yy(0), yy(1), -width)
            ' The start offsets go to slot 0 and to slot Length-2, the mirror of vertex 0.
            SrcPs(SrcPs.Length - 2) = yy(0)
            SrcPs(SrcPs.Length - 1) = SrcPs(0)
            ' Each interior vertex i+1 gets two offset points. The angle test against SrcPs(i)
            ' decides which point belongs on the side already started, so the two sides do not
            ' cross.
            For i = 0 To Ps.Length - 3
                If ComponentMath.IsSamePoint(Ps(i + 1), Ps(i + 2)) Then
                    yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                    ComponentMath.MoveByCross(yy(0), yy(1), width)
                    ' A repeated point gives no direction of its own, so both offsets are taken
                    ' from the incoming segment i.
                    If Math.Abs(ComponentMath.GetLineAngle(SrcPs(i), yy(0)) - ComponentMath.GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = yy(0)
                        yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                        ComponentMath.MoveByCross(yy(0), yy(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = yy(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = yy(0)
                        yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                        ComponentMath.MoveByCross(yy(0), yy(1), -width)
                        SrcPs(i + 1) = yy(0)
                    End If
                    Continue For
                End If
                ' When the incoming and outgoing angles match within 0.1, the vertex gets plain
                ' perpendicular offsets instead of miter points.
                If Math.Abs(ComponentMath.GetLineAngle(Ps(i), Ps(i + 1)) - ComponentMath.GetLineAngle(Ps(i + 2), Ps(i + 1))) < 0.1 Then
                    yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                    ComponentMath.MoveByCross(yy(0), yy(1), width)
                    If Math.Abs(ComponentMath.GetLineAngle(SrcPs(i), yy(0)) - ComponentMath.GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                        SrcPs(i + 1) = yy(0)
                        yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                        ComponentMath.MoveByCross(yy(0), yy(1), -width)
                        SrcPs(SrcPs.Length - i - 3) = yy(0)
                    Else
                        SrcPs(SrcPs.Length - i - 3) = yy(0)
                        yy(0) = Ps(i + 1) : yy(1) = Ps(i)
                        ComponentMath.MoveByCross(yy(0), yy(1), -width)
                        SrcPs(i + 1) = yy(0)
                    End If
                    Continue For
                End If
                ' In the general case, SrcLineAdjust returns the two miter points at the vertex.
                SrcLineAdjust(Ps(i), Ps(i + 2), Ps(i + 1), width, yy)
                If Math.Abs(ComponentMath.GetLineAngle(SrcPs(i), yy(0)) - ComponentMath.GetLineAngle(Ps(i), Ps(i + 1))) < 0.1 Then
                    SrcPs(i + 1) = yy(0)
                    SrcPs(SrcPs.Length - i - 3) = yy(1)
                Else
                    SrcPs(i + 1) = yy(1)
                    SrcPs(SrcPs.Length - i - 3) = yy(0)
                End If
            Next
            ' The last vertex fills slots n-1 and n. If the polyline ends on a repeated point,
            ' both slots copy their neighbours on the same side.
            yy(0) = Ps(Ps.Length - 1) : yy(1) = Ps(Ps.Length - 2)
            If ComponentMath.IsSamePoint(yy(0), yy(1)) Then
                SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = SrcPs(CInt((SrcPs.Length - 1) / 2) - 2)
                SrcPs(CInt((SrcPs.Length - 1) / 2)) = SrcPs(CInt((SrcPs.Length - 1) / 2) + 1)
            Else
                ' The end offsets are assigned by the same angle test as the interior vertices, so
                ' the end joins the correct side.
                ComponentMath.MoveByCross(yy(0), yy(1), width)
                SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = yy(0)
                If Math.Abs(ComponentMath.GetLineAngle(SrcPs(CInt((SrcPs.Length - 1) / 2) - 2), yy(0)) - ComponentMath.GetLineAngle(Ps(Ps.Length - 2), Ps(Ps.Length - 1))) < 0.1 Then
                    SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = yy(0)
                    yy(0) = Ps(Ps.Length - 1) : yy(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(yy(0), yy(1), -width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2)) = yy(0)
                Else
                    yy(0) = Ps(Ps.Length - 1) : yy(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(yy(0), yy(1), -width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2) - 1) = yy(0)
                    yy(0) = Ps(Ps.Length - 1) : yy(1) = Ps(Ps.Length - 2)
                    ComponentMath.MoveByCross(yy(0), yy(1), width)
                    SrcPs(CInt((SrcPs.Length - 1) / 2)) = yy(0)
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Computes the two outline corners at Cpt for the polyline pt1, Cpt, pt2, offset by width on
    ''' each side. The result replaces Ps with a new two-element array.
    ''' </summary>
    Private Sub SrcLineAdjust(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, _
        ByVal Cpt As CadLib.PointDouble, ByVal width As Integer, ByRef Ps() As CadLib.PointDouble)

        Dim yy1(1) As CadLib.PointDouble
        Dim yy2(1) As CadLib.PointDouble
        yy1(0) = pt1 : yy1(1) = Cpt
        CadLib.MathClass.MoveByCross(yy1(0), yy1(1), width)
        yy2(0) = pt1 : yy2(1) = Cpt
        CadLib.MathClass.MoveByCross(yy2(0), yy2(1), -width)

        Ps = New CadLib.PointDouble(1) {}
        ' When the path runs straight through Cpt (angles within 0.01), no miter exists, so the
        ' plain perpendicular offsets at Cpt are returned.
        If Math.Abs(ComponentMath.GetLineAngle(pt1, Cpt) - ComponentMath.GetLineAngle(Cpt, pt2)) < 0.01 Then
            Ps(0) = yy1(1) : Ps(1) = yy2(1)
            Exit Sub
        End If
        ' The second call passes the lines in the opposite order to get the corner on the other
        ' side.
        ComponentMath.GetLineLineIntOutPt(pt1, width, pt2, width, Cpt, Ps(0))
        ComponentMath.GetLineLineIntOutPt(pt2, width, pt1, width, Cpt, Ps(1))
    End Sub
    ''' <summary>
    ''' Returns the tool to its starting state after a finished piece or a cancel: the tip is
    ''' hidden, the tool and cursor are reset, the canvas trace is cleared and the arc input state
    ''' is dropped.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.Hide, "", "")
        CadObj.SetTool(CadLib.ToolInfo.YXTool, Nothing, True)
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CadLib.CursorType.Arrow)
        CadObj.ResetTracePS()
        MouseMoveFlag = False
        ReDim Ps(1)
        ' Angles does not need clearing here, because the next click sees Curtypes as Nothing and
        ' recreates all three arrays together.
        Curtypes = Nothing
        TracePs = Nothing
    End Sub
End Class
