' Draws and maintains slab strip components on the CAD canvas as three linked layers: a center
' line or arc, an outline, and a text label, all sharing one fid and one record whose status holds
' an item number for the parameter rows. The shared style value selects the input mode: straight
' segments collected by clicks and committed by a right click, an arc through three clicked
' points, or an arc from two points plus a radius. Before a straight segment is drawn, it is
' trimmed against existing strips in both directions, and collinear overlaps are merged or split;
' DrawGirder then builds it from GetGirderPs and the alignment chosen in HJDAttribute. Rename,
' redraw, offset and copy rebuild objects from their stored center geometry, and the methods that
' take fno address the outline and label as fno+1 and fno+2.
Imports CadLib
Imports Func

Public Class dbhjdClass
    Inherits BaseComponet
    ''' <summary>
    ''' Shared base layer numbers: 707 for the center line or arc, 708 for the outline, 709 for the
    ''' label. Each instance converts them with GetRealCNO when it is created.
    ''' </summary>
    Public Shared HJDCNO As Integer = 707
    Public Shared HJDCNO1 As Integer = 708
    Public Shared HJDFCNO As Integer = 709
    ''' <summary>
    ''' Real layer numbers used by the drawing and editing methods. ReDraw instead derives its layer
    ''' from each type through GetRealCNO(types(i), HJDCNO).
    ''' </summary>
    Public RealHJDCNO As Integer = GetRealCNO(HJDCNO)
    Public RealHJDCNO1 As Integer = GetRealCNO(HJDCNO1)
    Public RealHJDFCNO As Integer = GetRealCNO(HJDFCNO)
    ''' <summary>
    ''' Input mode shared by every instance: 1 collects straight segments, 2 builds an arc from
    ''' three clicks, and 3 builds one from two clicks plus a radius. With any other value,
    ''' LeftClick, TextEnter and MouseMove do nothing and RightClick cancels.
    ''' </summary>
    Public Shared style As Integer = 0
    ''' <summary>
    ''' Holds one component type per straight segment. An entry is appended whenever a point after
    ''' the first is taken, so Curtypes(i) belongs to the segment from trace point i to i+1.
    ''' SetInitState empties it.
    ''' </summary>
    Private Curtypes() As Integer = Nothing


    ''' <summary>
    ''' Enables the rubber-band preview in MouseMove once an arc has its second point. It is cleared
    ''' when the arc is committed or the state is reset.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' The two chord endpoints of a style 3 arc, captured as they are entered. They are reused for
    ''' the preview and for the final arc once the radius is known.
    ''' </summary>
    Private Ps(1) As CadLib.PointDouble
    ''' <summary>
    ''' Text height for arc labels. Only EditArcL reads it, passing it both as TextSize and to
    ''' CalcArcLabPos.
    ''' </summary>
    Private FontSize As Integer = 200

    ''' <summary>
    ''' Any key cancels the current input through the base ResetState. The other methods call
    ''' KeyPress(0) as their cancel path.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' Drawing starts only if IsCurRow holds and hjddlg returns OK; each refusal ends through
    ''' KeyPress(0). After that, the layer is prepared, the attribute window shown and the polyline
    ''' tool armed in this order.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先增墙构件")
            KeyPress(0)
            Exit Sub
        End If
        Dim Hjd As hjddlg = New hjddlg
        Dim ret As DialogResult = Hjd.ShowDialog()
        If ret <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("底板后浇带")
        HJDAttribute.Show()
        SetInitState()
    End Sub

    Public Overrides Sub Leave()
        ClearState()
        HJDAttribute.Close()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Handles typed input. In style 1 it appends the current type exactly as LeftClick does, which
    ''' keeps Curtypes aligned with the segments. Style 2 ignores typed text. In style 3, Value1
    ''' must be numeric: with two trace points it captures the second chord end and asks for a
    ''' radius, and with three or more it uses Value1 as the radius and the third trace point to
    ''' pick the side of the center.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If style = 1 Then
            If CadObj.TraceReal.Length > 1 Then

                If (Curtypes Is Nothing) Then
                    ReDim Curtypes(0)
                Else
                    ReDim Preserve Curtypes(UBound(Curtypes) + 1)
                End If
                Curtypes(UBound(Curtypes)) = GetCurType()
            End If
        ElseIf style = 2 Then
            Exit Sub
        ElseIf style = 3 Then
            If Not IsNumeric(Value1) Then
                Exit Sub
            End If
            If CadObj.TraceReal.Length = 2 Then
                Ps(1) = CadObj.TraceReal(1)
                CadObj.SetTipInfo(TipType.TipInput, "输入半径", "")
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length >= 3 Then
                Dim Radius As Double = CDbl(Value1)
                Dim OriginPt As PointDouble = CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))
                ' When CalOriginPt yields an empty point, nothing is committed and the input stays
                ' as it is, so another radius can be entered.
                If IsPtDblNothing(OriginPt) Then
                    Exit Sub
                End If
                Dim StartAngle As Double = 0
                Dim EndAngle As Double = 0
                CalArcInfo(OriginPt, Radius, CadObj.TraceReal(0), StartAngle, EndAngle)
                Dim width As Integer
                ' The stored width is halved into the offset used for the inner and outer arcs.
                ' For example, 300 gives 150. Assigning 301/2 to an Integer rounds 150.5 to the
                ' even value 150.
                width = GetHJDWidth(DBOperationClass.GetPubId(GetCurType()))
                width = width / 2
                CadObj.NewStep()
                ApendArcHJD(OriginPt, Radius, StartAngle, EndAngle, width, GetCurType())
                MouseMoveFlag = False
                SetInitState()
            End If
        End If

    End Sub

    ''' <summary>
    ''' StartAngle and EndAngle are the directions from the center to Ps(0) and Ps(1). They are
    ''' swapped when GetTowLinesAngle for the two chord ends and the center exceeds 180. The end is
    ''' then raised by 360 whenever it lies below the start, so on return EndAngle &gt;= StartAngle;
    ''' for example, 300 and 30 become 300 and 390.
    ''' </summary>
    Private Sub CalArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal pt As PointDouble, ByRef StartAngle As Double, ByRef EndAngle As Double)
        Dim Angle As Double
        Angle = GetTowLinesAngle(Ps(0), Ps(1), OriginPt)
        If Angle > 180 Then
            StartAngle = GetLineAngle(Ps(1), OriginPt)
            EndAngle = GetLineAngle(Ps(0), OriginPt)
        Else
            StartAngle = GetLineAngle(Ps(0), OriginPt)
            EndAngle = GetLineAngle(Ps(1), OriginPt)
        End If
        If EndAngle < StartAngle Then
            EndAngle += 360
        End If
    End Sub
    ''' <summary>
    ''' Preview only: DrawArc is called with False and nothing is appended. Style 1 has no preview,
    ''' so its branch is empty.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MouseMoveFlag Then
            Exit Sub
        End If
        If style = 1 Then


        ElseIf style = 2 Then
            If Not MouseMoveFlag Then
                Exit Sub
            End If

            Dim OriginPt As New PointDouble
            Dim radius As Double = 0
            Dim startangle As Double = 0
            Dim endangle As Double = 0


            ' ThreeEnsureCircle needs three trace points. If it cannot produce a circle, no
            ' preview is drawn for this move.
            If (CadObj.TraceReal.Length < 3) Then
                Exit Sub
            End If
            If Not ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), OriginPt, radius, startangle, endangle) Then
                Exit Sub
            End If

            ' The radius is remeasured on screen. The center and the point one radius to its left
            ' are both converted with RealToSrc, and their distance becomes the screen radius that
            ' DrawArc needs.
            Dim StartPt As New PointDouble
            StartPt.X = OriginPt.X - radius
            StartPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            StartPt = CadObj.RealToSrc(StartPt)

            radius = CalcDistance(StartPt, OriginPt)
            DrawArc(OriginPt, radius, startangle, endangle, CadObj, False)
        ElseIf style = 3 Then
            If Not MouseMoveFlag Then
                Exit Sub
            End If
            ' In style 3 the cursor acts as the third point, so radius, center and angles follow
            ' the mouse. They are computed the same way the third click computes them in
            ' LeftClick.
            Dim pt As PointDouble = CadObj.SrcToReal(p)
            Dim radius As Double = CalRadius(Ps(0), Ps(1), pt)
            Dim OriginPt As PointDouble = CalOriginPt(Ps(0), Ps(1), radius, pt)
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            CalArcInfo(OriginPt, radius, pt, StartAngle, EndAngle)

            Dim StartPt As New PointDouble
            StartPt.X = OriginPt.X - radius
            StartPt.Y = OriginPt.Y

            OriginPt = CadObj.RealToSrc(OriginPt)
            StartPt = CadObj.RealToSrc(StartPt)

            Dim rr As Double = CalcDistance(StartPt, OriginPt)
            DrawArc(OriginPt, rr, StartAngle, EndAngle, CadObj, False)
        End If
    End Sub

    ''' <summary>
    ''' Commits style 1 input. Each consecutive pair of trace points becomes one strip, and the
    ''' whole batch is placed in one step. With fewer than two points, or in any other style, the
    ''' input is cancelled instead.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then


            If CadObj.TraceReal.Length >= 2 Then
                CadObj.NewStep()
                Dim pt1 As PointDouble = New PointDouble
                Dim pt2 As PointDouble = New PointDouble
                Dim i As Integer
                For i = 0 To CadObj.TraceReal.Length - 2
                    pt1 = CadObj.TraceReal(i)
                    pt2 = CadObj.TraceReal(i + 1)
                    ' Empty trace points are skipped. Their neighbouring segments are still
                    ' processed.
                    If IsPtDblNothing(pt1) Or IsPtDblNothing(pt2) Then
                        Continue For
                    End If
                    ' LengthShortLine1 takes pt1 and pt2 ByRef and may move one of them.
                    ' LengthShortLine2, YCLParallel and DrawGirder therefore all work with the
                    ' trimmed segment.
                    LengthShortLine1(pt1, pt2)
                    ' Segment i takes its type from Curtypes(i), the entry added when its end
                    ' point was entered.
                    LengthShortLine2(pt1, pt2, Curtypes(i))
                    YCLParallel(pt1, pt2, Curtypes(i))
                    DrawGirder(pt1, pt2, Curtypes(i))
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
    '延长线或剪切线处理
    Public Sub YCLParallel(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim ObjIds() As Integer
        Dim mbr As MBRVar = New MBRVar()
        GetMbrValue(pt1, pt2, mbr)
        ObjIds = Nothing
        CadObj.GetLayerObj(RealHJDCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ObjIds, True)
        If ObjIds Is Nothing Then
            Exit Sub
        End If
        If ObjIds.Length = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        Dim obj As CadLib.GraphicsBlock
        Dim line1pt1 As PointDouble
        Dim line1pt2 As PointDouble
        For i = 0 To ObjIds.Length - 1 Step 1
            obj = Nothing
            obj = CadObj.GetObjValue(RealHJDCNO, ObjIds(i))
            If obj Is Nothing Then
                Continue For
            End If
            If (TypeOf obj Is CadLib.PolyLineBlock) Then
                line1pt1 = CType(obj, CadLib.PolyLineBlock).ps(0)
                line1pt2 = CType(obj, CadLib.PolyLineBlock).ps(1)

                If ComponentMath.IsParallel(pt1, pt2, line1pt1, line1pt2) Then
                    Paralllel(pt1, pt2, line1pt1, line1pt2, ObjIds(i))
                End If
            End If
        Next

    End Sub
    '生成后浇带对象的参数 两个postion用于取参数数是否一样
    Private Function EditGirderParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Integer
        Dim item_no As Integer
        Dim property_no As Integer
        Dim itemparam_no As Integer
        Dim itemno1 As Integer
        Dim position1 As PointDouble
        Dim position2 As PointDouble
        Dim rec = New GraphyRec()  '读取构件信息记录集
        CadObj.GetRecByfid(fno, fid, rec)
        item_no = 0
        itemparam_no = 0
        Dim status As Integer = rec.status

        Dim extpro As String      '..............PT1项拓展性
        Dim fsthdh As String      '..............PT1的编号
        Dim secpro As String      '..............PT2项拓展性
        Dim scdhdh As String      '..............PT2的编号
        Dim hdtdx As Integer      '..............后浇带是否为局部
        Dim pt1ppro As Integer = 0    '..............与墙相关的参数
        Dim pt1gce As Integer = 0     '..............拼接处的参数
        Getlay_cpt_itemIds(status, item_no, pt1ppro, pt1gce, itemparam_no)


        position1 = New PointDouble
        position2 = New PointDouble
        extpro = ""
        scdhdh = ""
        fsthdh = ""
        hdtdx = 0

        '取第一个分区的原值
        itemno1 = item_no
        secpro = Nothing
        '取第一个分区的拓展性、编号、高度、型号
        Getlay_cpt_property(itemno1, position1, fsthdh, position2, scdhdh, secpro, extpro, hdtdx)
        ' When hdtdx is 1 or both stored values are equal, no interpolation is needed. The new
        ' item simply points at the existing property row, and no property row is inserted.
        If hdtdx = 1 Or fsthdh = scdhdh Then
            item_no = GetLay_cpt_itemNextId()
            Insertlay_cpt_item(item_no, itemno1, 0, 0, itemparam_no)

            Return item_no
        End If
        '把后浇带与墙围网相交的两点投射到墙的中线并计位置
        '取第一个分区的编号，拓展性，墙上的一个距离长度可得到与第二个编号的高度和拓展性
        Dim dbrgc1 As Double = 0
        Dim dbrgc2 As Double = 0
        '第一个点的后浇带的距离
        If IsSamePoint(pt1, position1) Then
            dbrgc1 = CDbl(fsthdh)
        ElseIf IsSamePoint(pt1, position2) Then
            dbrgc1 = CDbl(scdhdh)
        Else
            Dim wholov As Double = CalcDistance(position1, position2)
            If CInt(fsthdh) > CInt(scdhdh) Then
                Dim poui As Double = CalcDistance(position2, pt1)
                dbrgc1 = poui * (CInt(fsthdh) - CInt(scdhdh)) / wholov + CInt(scdhdh)
            Else
                Dim poui As Double = CalcDistance(position1, pt1)
                dbrgc1 = poui * (CInt(scdhdh) - CInt(fsthdh)) / wholov + CInt(fsthdh)
            End If

        End If
        '第二个点的后浇带的距离
        If IsSamePoint(pt2, position1) Then
            dbrgc2 = CDbl(fsthdh)
        ElseIf IsSamePoint(pt2, position2) Then
            dbrgc2 = CDbl(scdhdh)
        Else
            Dim wholov As Double = CalcDistance(position1, position2)
            If CInt(fsthdh) > CInt(scdhdh) Then
                Dim poui As Double = CalcDistance(position2, pt2)
                dbrgc2 = poui * (CInt(fsthdh) - CInt(scdhdh)) / wholov + CInt(scdhdh)
            Else
                Dim poui As Double = CalcDistance(position1, pt2)
                dbrgc2 = poui * (CInt(scdhdh) - CInt(fsthdh)) / wholov + CInt(fsthdh)
            End If


        End If

        ' A fresh property row stores both values rounded by CInt, for example 180.4 becomes 180,
        ' together with the coordinates of pt1 and pt2. A new item links to it.
        item_no = GetLay_cpt_itemNextId()
        property_no = GetLay_cpt_propertyNextId()

        '插入一个新的节点
        Insertlay_cpt_property(property_no, 0, CInt(dbrgc1), CInt(dbrgc2), "", extpro, pt1.X, pt1.Y, pt2.X, pt2.Y)

        Insertlay_cpt_item(item_no, property_no, 0, 0, itemparam_no)

        Return item_no
    End Function
    '生成后浇带对象
    Private Sub EditGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)

        Dim statusx As Integer = EditGirderParam(fno, fid, ps1(0), ps1(1))

        Dim rec = New GraphyRec()
        rec.fid = fid
        rec.type = type
        rec.status = statusx
        rec.caption = GetNameByType(type)
        '后浇带的中线
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        '后浇带的的两条线
        EditLines(fno + 1, rec, CadObj, ps2)
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), CalcDistance(ps2(1), ps2(2)))
    End Sub
    '求底板后浇带与延长线或者剪切线平行的边
    Private Sub Paralllel(ByVal line1pt1 As PointDouble, _
                            ByVal line1pt2 As PointDouble, _
                                ByVal line2pt1 As PointDouble, _
                                    ByVal line2pt2 As PointDouble, _
                                        ByVal fid As Integer)
        ' line1 is the new segment and line2 the existing center line fid. If they share an
        ' endpoint and point the same way from it within 0.1 degrees, they overlap. A new segment
        ' at least as long swallows the strip, which is deleted from all three layers; otherwise
        ' the strip is rebuilt from the new segment's far end to its own far end. Example:
        ' existing (0,0)-(10,0), new (0,0)-(4,0), rebuilt as (4,0)-(10,0).
        If IsSamePoint(line1pt1, line2pt1) Then
            Dim angle1 As Double = GetLineAngle(line1pt2, line1pt1)
            Dim angle2 As Double = GetLineAngle(line2pt2, line2pt1)

            ' If the shared endpoint has diverging directions, the segments only touch. Nothing
            ' changes, and the later endpoint pairings are not tested.
            If Math.Abs(angle1 - angle2) < 0.1 Then

                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    Dim retgir As GraphyRec = New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, retgir)
                    Dim Fillps() As PointDouble = Nothing
                    Dim Midps() As PointDouble = Nothing
                    Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retgir.type))
                    GraphySizeClass.GetGirderPs(line1pt2, line2pt2, dbwidth / 2, Fillps, Midps)
                    EditGirder(Fillps, Midps, RealHJDCNO, fid, retgir.type)
                End If

                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) Then
            Dim angle1 As Double = GetLineAngle(line1pt2, line1pt1)
            Dim angle2 As Double = GetLineAngle(line2pt1, line2pt2)

            If Math.Abs(angle1 - angle2) < 0.1 Then

                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else

                    Dim retgir As GraphyRec = New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, retgir)
                    Dim Fillps() As PointDouble = Nothing
                    Dim Midps() As PointDouble = Nothing
                    Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retgir.type))
                    GraphySizeClass.GetGirderPs(line2pt1, line1pt2, dbwidth / 2, Fillps, Midps)
                    EditGirder(Fillps, Midps, RealHJDCNO, fid, retgir.type)
                End If


                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) Then
            Dim angle1 As Double = GetLineAngle(line1pt1, line1pt2)
            Dim angle2 As Double = GetLineAngle(line2pt2, line2pt1)

            If Math.Abs(angle1 - angle2) < 0.1 Then

                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    Dim retgir As GraphyRec = New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, retgir)
                    Dim Fillps() As PointDouble = Nothing
                    Dim Midps() As PointDouble = Nothing
                    Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retgir.type))
                    GraphySizeClass.GetGirderPs(line2pt2, line1pt1, dbwidth / 2, Fillps, Midps)
                    EditGirder(Fillps, Midps, RealHJDCNO, fid, retgir.type)
                End If

                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt2, line2pt2) Then
            Dim angle1 As Double = GetLineAngle(line1pt1, line1pt2)
            Dim angle2 As Double = GetLineAngle(line2pt1, line2pt2)

            If Math.Abs(angle1 - angle2) < 0.1 Then

                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    CadObj.DeleteObject(RealHJDCNO, fid)
                    CadObj.DeleteObject(RealHJDCNO1, fid)
                    CadObj.DeleteObject(RealHJDFCNO, fid)
                Else
                    Dim retgir As GraphyRec = New GraphyRec
                    CadObj.GetRecByfid(RealHJDCNO, fid, retgir)
                    Dim Fillps() As PointDouble = Nothing
                    Dim Midps() As PointDouble = Nothing
                    Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retgir.type))
                    GraphySizeClass.GetGirderPs(line2pt1, line1pt1, dbwidth / 2, Fillps, Midps)
                    EditGirder(Fillps, Midps, RealHJDCNO, fid, retgir.type)
                End If
                Exit Sub
            End If
        Else
            ' With no shared endpoint, the strip's parameter rows are read first, because hdtdx
            ' decides the label pen for any pieces created below.
            Dim retGrapy As GraphyRec = New GraphyRec
            CadObj.GetRecByfid(RealHJDCNO, fid, retGrapy)
            Dim hdtdx As Integer = 0
            Dim item_no As Integer = 0
            Dim itemparam_no As Integer = 0

            Dim status As Integer = retGrapy.status
            Dim extpro As String      '..............PT1项拓展性
            Dim fsthdh As String      '..............PT1的编号
            Dim secpro As String      '..............PT2项拓展性
            Dim scdhdh As String      '..............PT2的编号

            Dim pt1ppro As Integer = 0    '..............与墙相关的参数
            Dim pt1gce As Integer = 0     '..............拼接处的参数
            Getlay_cpt_itemIds(status, item_no, pt1ppro, pt1gce, itemparam_no)
            Dim positionpt1 As PointDouble = New PointDouble
            Dim positionpt2 As PointDouble = New PointDouble
            Getlay_cpt_property(item_no, positionpt1, fsthdh, positionpt2, scdhdh, secpro, extpro, hdtdx)

            ' Overlap handling applies only when IsLineCantionLine reports both segments on one
            ' line. Otherwise the strip is left unchanged.
            If IsLineCantionLine(line1pt1, line1pt2, line2pt1, line2pt2, False) Then  '............判断是否在一条直线方向
                Dim retPt As PointDouble = New PointDouble
                ' These are the feet of the perpendiculars from both ends of the new segment onto
                ' the existing one. IsBreakLine then tells whether each foot lies within the
                ' existing segment.
                Dim Pt1gc As PointDouble = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                Dim Pt2gc As PointDouble = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                ' When both feet lie within the existing strip, the new segment sits inside it.
                ' The strip is split into two pieces, each running from one of its own ends to the
                ' foot nearer that end.
                If IsBreakLine(line2pt1, line2pt2, Pt1gc) AndAlso IsBreakLine(line2pt1, line2pt2, Pt2gc) Then         '.........上面分第一种的特殊情况
                    If CalcDistance(Pt1gc, line2pt1) < CalcDistance(Pt1gc, line2pt2) Then                              '.........计算另一个点与雄两个端点的距离
                        Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retGrapy.type))
                        Dim Fillps() As PointDouble = Nothing
                        Dim Midps() As PointDouble = Nothing
                        GraphySizeClass.GetGirderPs(line2pt1, Pt1gc, dbwidth / 2, Fillps, Midps)
                        ' Each piece gets its own parameters, computed against the original fid's
                        ' record, and a new fid. The record fields are reused for both pieces.
                        Dim newStatus As Integer = EditGirderParam(RealHJDCNO, fid, Fillps(0), Fillps(1))
                        retGrapy.status = newStatus
                        retGrapy.fid = ProjFid.NextVal()
                        Dim fNullindex As Integer = GetLayPenCode(retGrapy.type)
                        Dim iIndex As Integer = 0
                        ' The label pen depends on hdtdx: a non-zero value uses the type's pen,
                        ' and zero uses the next one (pen 5 gives 6). The center line and outline
                        ' always use the type's pen.
                        If hdtdx <> 0 Then
                            iIndex = fNullindex
                        Else
                            iIndex = fNullindex + 1
                        End If
                        AddLine(RealHJDCNO, retGrapy, Fillps(0), Fillps(1), fNullindex)
                        AddLines(RealHJDCNO1, retGrapy, CadObj, Midps, fNullindex, fNullindex)
                        AddLineFont(RealHJDFCNO, retGrapy, CadObj, Fillps(0), Fillps(1), dbwidth, iIndex)
                        Call GraphySizeClass.GetGirderPs(line2pt2, Pt2gc, dbwidth / 2, Fillps, Midps)
                        newStatus = EditGirderParam(RealHJDCNO, fid, Fillps(0), Fillps(1))
                        retGrapy.status = newStatus
                        retGrapy.fid = ProjFid.NextVal()
                        AddLine(RealHJDCNO, retGrapy, Fillps(0), Fillps(1), fNullindex)
                        AddLines(RealHJDCNO1, retGrapy, CadObj, Midps, fNullindex, fNullindex)
                        AddLineFont(RealHJDFCNO, retGrapy, CadObj, Fillps(0), Fillps(1), dbwidth, iIndex)
                        ' The original is deleted only after both pieces exist, because
                        ' EditGirderParam reads its record by fid.
                        CadObj.DeleteObject(RealHJDCNO, fid)
                        CadObj.DeleteObject(RealHJDCNO1, fid)
                        CadObj.DeleteObject(RealHJDFCNO, fid)
                    Else
                        Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(retGrapy.type))
                        Dim Fillps() As PointDouble = Nothing
                        Dim Midps() As PointDouble = Nothing
                        GraphySizeClass.GetGirderPs(line2pt1, Pt2gc, dbwidth / 2, Fillps, Midps)
                        Dim newStatus As Integer = EditGirderParam(RealHJDCNO, fid, Fillps(0), Fillps(1))
                        retGrapy.status = newStatus
                        retGrapy.fid = ProjFid.NextVal()
                        Dim fNullindex As Integer = GetLayPenCode(retGrapy.type)
                        Dim iIndex As Integer = 0
                        If hdtdx <> 0 Then
                            iIndex = fNullindex
                        Else
                            iIndex = fNullindex + 1
                        End If
                        AddLine(RealHJDCNO, retGrapy, Fillps(0), Fillps(1), fNullindex)
                        AddLines(RealHJDCNO1, retGrapy, CadObj, Midps, fNullindex, fNullindex)
                        AddLineFont(RealHJDFCNO, retGrapy, CadObj, Fillps(0), Fillps(1), dbwidth, iIndex)
                        Call GraphySizeClass.GetGirderPs(line2pt2, Pt1gc, dbwidth / 2, Fillps, Midps)
                        newStatus = EditGirderParam(RealHJDCNO, fid, Fillps(0), Fillps(1))
                        retGrapy.status = newStatus
                        retGrapy.fid = ProjFid.NextVal()
                        AddLine(RealHJDCNO, retGrapy, Fillps(0), Fillps(1), fNullindex)
                        AddLines(RealHJDCNO1, retGrapy, CadObj, Midps, fNullindex, fNullindex)
                        AddLineFont(RealHJDFCNO, retGrapy, CadObj, Fillps(0), Fillps(1), dbwidth, iIndex)
                        CadObj.DeleteObject(RealHJDCNO, fid)
                        CadObj.DeleteObject(RealHJDCNO1, fid)
                        CadObj.DeleteObject(RealHJDFCNO, fid)

                    End If
                    Exit Sub
                End If


                '..............第一种...求垂线 垂足是否都在线段上
                If IsBreakLine(line2pt1, line2pt2, Pt1gc) Then
                    retPt = Pt1gc
                ElseIf IsBreakLine(line2pt1, line2pt2, Pt2gc) Then
                    retPt = Pt2gc
                Else                                              '................第二种情况求线段上的垂线是否全在线段垂上
                    ' When neither foot lies inside, the existing strip is tested the other way
                    ' round. If line2pt1 projects onto the new segment, the strip lies inside it
                    ' and is deleted; otherwise the two are disjoint and nothing changes.
                    Dim Pt1gcs As PointDouble = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If IsBreakLine(line1pt1, line1pt2, Pt1gcs) Then
                        CadObj.DeleteObject(RealHJDCNO, fid)
                        CadObj.DeleteObject(RealHJDCNO1, fid)
                        CadObj.DeleteObject(RealHJDFCNO, fid)
                        Exit Sub
                    End If
                    Exit Sub
                End If
                Dim postLinept1 As PointDouble = New PointDouble
                Dim postLinept2 As PointDouble = New PointDouble
                ' Whichever existing end projects onto the new segment is covered. The other end,
                ' postLinept2, is kept.
                Dim pt11 As PointDouble = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                If IsBreakLine(line1pt1, line1pt2, pt11) = True Then
                    postLinept1 = line2pt1
                    postLinept2 = line2pt2
                Else
                    postLinept1 = line2pt2
                    postLinept2 = line2pt1
                End If
                Dim retgir As GraphyRec = New GraphyRec
                CadObj.GetRecByfid(RealHJDCNO, fid, retgir)

                Dim Fillps2() As PointDouble = Nothing
                Dim Midps2() As PointDouble = Nothing
                Dim dbwidth2 As Integer = GetHJDWidth(DBOperationClass.GetPubId(retgir.type))
                ' The strip is rebuilt in place from its uncovered end to retPt, with half the
                ' width of its own type.
                GraphySizeClass.GetGirderPs(postLinept2, retPt, dbwidth2 / 2, Fillps2, Midps2)
                EditGirder(Fillps2, Midps2, RealHJDCNO, fid, retgir.type)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Trims the new segment's ends ByRef against existing strips found in its bounding box. An
    ''' endpoint inside an existing strip's band is pulled back to that strip's center line. At most
    ''' one endpoint changes per call, since the loop exits after the first adjustment.
    ''' </summary>
    Public Sub LengthShortLine1(ByRef pt1 As PointDouble, _
                                ByRef pt2 As PointDouble)
        Dim ObjIds() As Integer
        Dim mbr As MBRVar = New MBRVar()
        GetMbrValue(pt1, pt2, mbr)
        ObjIds = Nothing
        ' Candidates are looked up on the outline layer by bounding box. Their geometry and record
        ' are then read from the center layer under the same fid.
        GetObjfidsBymbr(CadObj, mbr, RealHJDCNO1, ObjIds)
        If ObjIds Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim obj As CadLib.GraphicsBlock
        Dim dbwidth As Integer
        obj = Nothing
        dbwidth = 0
        Dim grafRecc As GraphyRec = New GraphyRec
        For i = 0 To ObjIds.Length - 1 Step 1
            obj = CadObj.GetObjValue(RealHJDCNO, ObjIds(i), grafRecc)
            dbwidth = GetHJDWidth(DBOperationClass.GetPubId(grafRecc.type))
            If obj Is Nothing Then
                Continue For
            End If
            If Not (TypeOf obj Is CadLib.PolyLineBlock) Then
                ' A candidate that is not a straight line, such as an arc, ends the scan. Later
                ' candidates are not examined.
                Exit For
            End If
            Dim line1pt1 As PointDouble = CType(obj, PolyLineBlock).ps(0)
            Dim line1pt2 As PointDouble = CType(obj, PolyLineBlock).ps(1)


            Dim line2pt1 As PointDouble = line1pt1
            Dim line2pt2 As PointDouble = line1pt2

            Dim line1Ptj1 As PointDouble = line1pt1
            Dim line1Ptj2 As PointDouble = line1pt2

            ' The band extends half the strip width plus one unit on each side of its center line;
            ' for width 300 that is 151 per side, 302 in total. The five points close the polygon,
            ' which GraphicsPath tests using integer points.
            ComponentMath.MoveByCross(line2pt1, line2pt2, CInt(dbwidth / 2) + 1)

            ComponentMath.MoveByCross(line1Ptj1, line1Ptj2, -CInt(dbwidth / 2) - 1)

            Dim regionPath As System.Drawing.Drawing2D.GraphicsPath
            regionPath = New System.Drawing.Drawing2D.GraphicsPath()

            Dim ptArray(4) As PointDouble

            ptArray(0) = line2pt1
            ptArray(1) = line1Ptj1
            ptArray(2) = line1Ptj2
            ptArray(3) = line2pt2

            ptArray(4) = line2pt1

            Dim iptArray() As Point = Nothing

            PsDblToPs(ptArray, iptArray)
            regionPath.AddLines(iptArray)
            ' A parallel candidate is skipped, since its line never meets the new segment in one
            ' point.
            If ComponentMath.IsParallel(pt1, pt2, line1pt1, line1pt2) Then
                Continue For
            Else
                ' If both ends already lie inside one strip, the segment is left unchanged.
                ' Otherwise the inside end moves to the intersection with that strip's center
                ' line, unless no intersection is found, in which case the next candidate is
                ' tried.
                If regionPath.IsVisible(PointDblToPoint(pt1)) AndAlso regionPath.IsVisible(PointDblToPoint(pt2)) Then
                    Exit Sub
                ElseIf regionPath.IsVisible(PointDblToPoint(pt1)) Then
                    Dim retpt As PointDouble = GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                    If IsPtDblNothing(retpt) Then
                        Continue For
                    End If
                    pt1 = retpt
                    Exit Sub
                ElseIf regionPath.IsVisible(PointDblToPoint(pt2)) Then
                    Dim retpt As PointDouble = GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                    If IsPtDblNothing(retpt) Then
                        Continue For
                    End If
                    pt2 = retpt
                    Exit Sub

                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Trims existing strips against the new segment pt1-pt2, using the band of the new segment's
    ''' own type. Strips with one end inside the band are cut back to the new center line. Unlike
    ''' LengthShortLine1, every candidate is visited, and pt1 and pt2 are not changed.
    ''' </summary>
    Public Sub LengthShortLine2(ByRef pt1 As PointDouble, _
                               ByRef pt2 As PointDouble, _
                               ByVal type As Integer)
        Dim ObjIds() As Integer
        Dim obj As CadLib.GraphicsBlock
        obj = Nothing
        Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(type))


        Dim line2pt1 As PointDouble = pt1
        Dim line2pt2 As PointDouble = pt2

        Dim line1Ptj1 As PointDouble = pt1
        Dim line1Ptj2 As PointDouble = pt2
        ' The band spans half the width plus one unit on each side of the new segment. For
        ' example, width 300 gives 151 on each side.
        ComponentMath.MoveByCross(line2pt1, line2pt2, CInt(dbwidth / 2) + 1)

        ComponentMath.MoveByCross(line1Ptj1, line1Ptj2, -CInt(dbwidth / 2) - 1)


        Dim regionPath As System.Drawing.Drawing2D.GraphicsPath
        regionPath = New System.Drawing.Drawing2D.GraphicsPath()

        Dim ptArray(4) As PointDouble

        ptArray(0) = line2pt1
        ptArray(1) = line1Ptj1
        ptArray(2) = line1Ptj2
        ptArray(3) = line2pt2

        ptArray(4) = line2pt1

        Dim iptArray() As Point = Nothing

        PsDblToPs(ptArray, iptArray)
        regionPath.AddLines(iptArray)

        Dim mbr As MBRVar = New MBRVar()
        GetMbrValue(ptArray, mbr)
        ObjIds = Nothing
        ' Candidates are found by the band's bounding box. The exact inside test below uses the
        ' polygon itself.
        GetObjfidsBymbr(CadObj, mbr, RealHJDCNO, ObjIds)
        If ObjIds Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim grafRec As GraphyRec = New GraphyRec

        For i = 0 To ObjIds.Length - 1 Step 1
            obj = CadObj.GetObjValue(RealHJDCNO, ObjIds(i), grafRec)
            If obj Is Nothing Then
                Continue For
            End If
            If Not (TypeOf obj Is CadLib.PolyLineBlock) Then
                Exit For
            End If
            Dim line1pt1 As PointDouble = CType(obj, CadLib.PolyLineBlock).ps(0)
            Dim line1pt2 As PointDouble = CType(obj, CadLib.PolyLineBlock).ps(1)

            ' A strip with both ends inside the band lies within the new one. The loop stops here,
            ' and later candidates are not trimmed.
            If regionPath.IsVisible(PointDblToPoint(line1pt1)) AndAlso regionPath.IsVisible(PointDblToPoint(line1pt2)) Then
                Exit Sub
            ElseIf regionPath.IsVisible(PointDblToPoint(line1pt1)) Then
                Dim retpt As PointDouble = GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                If IsPtDblNothing(retpt) Then
                    Continue For
                End If
                If IsSamePoint(line1pt2, retpt) Then
                    Delete(RealHJDCNO, ObjIds(i))

                Else
                    Dim Midps() As PointDouble = Nothing
                    Dim Fillps() As PointDouble = Nothing
                    Dim iwidth As Integer
                    iwidth = GetHJDWidth(DBOperationClass.GetPubId(grafRec.type))
                    ' The strip is rebuilt in place from its outside end to the intersection, at
                    ' half the width of its own type.
                    GraphySizeClass.GetGirderPs(line1pt2, retpt, iwidth / 2, Midps, Fillps)
                    EditGirder(Midps, Fillps, RealHJDCNO, ObjIds(i), grafRec.type)
                End If
            ElseIf regionPath.IsVisible(PointDblToPoint(line1pt2)) Then
                Dim retpt As PointDouble = GetTowLineIntersecPt(pt1, pt2, line1pt1, line1pt2)
                If IsPtDblNothing(retpt) Then
                    Continue For
                End If
                If IsSamePoint(line1pt1, retpt) Then
                    Delete(RealHJDCNO, ObjIds(i))
                Else
                    Dim Fillps() As PointDouble = Nothing
                    Dim Midps() As PointDouble = Nothing
                    Dim iwidth As Integer
                    iwidth = GetHJDWidth(DBOperationClass.GetPubId(grafRec.type))
                    GraphySizeClass.GetGirderPs(line1pt1, retpt, iwidth / 2, Fillps, Midps)
                    EditGirder(Fillps, Midps, RealHJDCNO, ObjIds(i), grafRec.type)
                End If


            End If
        Next
    End Sub

    ''' <summary>
    ''' Recreates an arc strip under a new fid and type. Parameters are copied from the old fid
    ''' through EditLayParam, and the label keeps the old label's pen code. The old fid must still
    ''' exist, because its label is read here; ChangeNameCPT deletes it afterwards.
    ''' </summary>
    Public Sub ChangeNameArcHJD(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim item_no As Integer
        Dim layerid As Integer = 1
        Dim OutBordStr As String = ""

        item_no = EditLayParam(CadObj, fno, fid)
        Dim pt1Pts() As PolyLineBlock
        Dim fontObj As GraphicsBlock

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = item_no
        rec.caption = GetNameByType(type)
        Dim penno As Integer = GetLayPenCode(type)
        AddArc(fno, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, penno)

        ' The outline is two end caps joining the inner and outer arcs at radius minus and plus
        ' Ply. For example, radius 5000 and Ply 150 give 4850 and 5150.
        ReDim pt1Pts(1)
        Dim Ps1() As PointDouble = Nothing
        Dim Ps2() As PointDouble = Nothing
        GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, Ps1)
        GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, Ps2)
        pt1Pts(0) = LineObj(Ps1(0), Ps2(0))
        pt1Pts(1) = LineObj(Ps1(1), Ps2(1))

        Dim arbr() As ArcBlock
        ReDim arbr(1)
        arbr(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arbr(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)


        AddUnion(fno + 1, rec, CadObj, pt1Pts, arbr, penno, penno)

        '加弧构件标注
        fontObj = CadObj.GetObjValue(fno + 2, fid)
        AddArcFont(fno + 2, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, fontObj.PenCode)
    End Sub

    ''' <summary>
    ''' Appends a new arc strip with fresh parameter rows (ApendHJDParam with 1 and empty strings)
    ''' and a new fid. Its center arc, outline and label go to the three real layers, all with the
    ''' type's pen.
    ''' </summary>
    Public Sub ApendArcHJD(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)
        Dim item_no As Integer
        Dim layerid As Integer = 1
        Dim OutBordStr As String = ""

        item_no = ApendHJDParam(layerid, OutBordStr, OutBordStr, "")
        Dim pt1Pts() As PolyLineBlock

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal
        rec.type = type
        rec.status = item_no
        rec.caption = GetNameByType(type)

        Dim penno As Integer = GetLayPenCode(type)
        AddArc(RealHJDCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, penno)

        ReDim pt1Pts(1)
        Dim Ps1() As PointDouble = Nothing
        Dim Ps2() As PointDouble = Nothing
        GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, Ps1)
        GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, Ps2)
        pt1Pts(0) = LineObj(Ps1(0), Ps2(0))
        pt1Pts(1) = LineObj(Ps1(1), Ps2(1))

        Dim arbr() As ArcBlock
        ReDim arbr(1)
        arbr(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        arbr(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)

        AddUnion(RealHJDCNO1, rec, CadObj, pt1Pts, arbr, penno, penno)
        '加弧构件标注
        AddArcFont(RealHJDFCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, Ply, penno)
    End Sub

    ''' <summary>
    ''' Each style advances its own input. Style 1 only records types, because segments are
    ''' committed on right click; styles 2 and 3 commit the arc once their third point arrives.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 1 Then
            CadObj.SetTipInfo(TipType.TipInfo, "", "")
            If CadObj.TraceReal.Length > 1 Then
                If (Curtypes Is Nothing) Then
                    ReDim Curtypes(0)
                Else
                    ReDim Preserve Curtypes(UBound(Curtypes) + 1)
                End If
                Curtypes(UBound(Curtypes)) = GetCurType()
            End If
        ElseIf style = 2 Then
            ' Style 2 prompts for a middle point and then a third, enabling the preview after the
            ' second. The third click builds the circle through all three points.
            If CadObj.TraceReal.Length = 1 Then
                CadObj.SetTipInfo(TipType.TipMsg, "请输入中间一点", "")
            ElseIf CadObj.TraceReal.Length = 2 Then
                CadObj.SetTipInfo(TipType.TipMsg, "输入第三点", "")
                MouseMoveFlag = True
            ElseIf CadObj.TraceReal.Length = 3 Then
                Dim OriginPt As New PointDouble
                Dim radius As Double = 0
                Dim startangle As Double = 0
                Dim endangle As Double = 0
                ' When ThreeEnsureCircle reports no circle, the click commits nothing.
                If Not ThreeEnsureCircle(CadObj.TraceReal(0), CadObj.TraceReal(1), CadObj.TraceReal(2), OriginPt, radius, startangle, endangle) Then
                    Exit Sub
                End If

                Dim width As Integer
                width = GetHJDWidth(DBOperationClass.GetPubId(GetCurType()))
                width = width / 2
                CadObj.NewStep()
                ApendArcHJD(OriginPt, radius, startangle, endangle, width, GetCurType())
                MouseMoveFlag = False
                SetInitState()
            End If
        ElseIf style = 3 Then
            ' Style 3 runs in two phases. Before MouseMoveFlag is set, clicks fill Ps(0) and
            ' Ps(1); after it, the third click supplies the radius and side in place of a typed
            ' value.
            If Not MouseMoveFlag Then                                          '加弧构件的情况下  先做
                If CadObj.TraceReal.Length = 1 Then
                    Ps(0) = CadObj.TraceReal(0)
                    CadObj.SetTipInfo(TipType.TipInfo, "请输入第二点", "")
                ElseIf CadObj.TraceReal.Length = 2 Then
                    Ps(1) = CadObj.TraceReal(1)
                    CadObj.SetTipInfo(TipType.TipInput, "输入半径", "")
                    MouseMoveFlag = True
                End If
            Else
                If CadObj.TraceReal.Length = 3 Then         '第三步
                    ' The radius and center come from the clicked point, exactly as the mouse
                    ' preview computed them.
                    Dim Radius As Double = CalRadius(Ps(0), Ps(1), CadObj.TraceReal(2))
                    Dim OriginPt As PointDouble = CalOriginPt(Ps(0), Ps(1), Radius, CadObj.TraceReal(2))

                    Dim StartAngle As Double = 0
                    Dim EndAngle As Double = 0
                    CalArcInfo(OriginPt, Radius, CadObj.TraceReal(2), StartAngle, EndAngle)
                    Dim width As Integer
                    width = GetHJDWidth(DBOperationClass.GetPubId(GetCurType()))
                    width = width / 2
                    CadObj.NewStep()
                    ApendArcHJD(OriginPt, Radius, StartAngle, EndAngle, width, GetCurType())
                    MouseMoveFlag = False
                    SetInitState()
                End If

            End If
        End If

    End Sub

    '删除底板后浇带
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        ' Removes the strip fid from fno, fno+1 and fno+2, the same offsets the editing methods
        ' use. The result is always True.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        Return True
    End Function

    '改名底板后浇带
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        For j As Integer = 0 To fids.Length - 1
            fid = fids(j)
            Dim obj As CadLib.GraphicsBlock
            obj = CadObj.GetObjValue(RealHJDCNO, fid)
            If obj Is Nothing Then
                Exit Sub
            End If
            If TypeOf obj Is CadLib.PolyLineBlock Then                           '...底板后浇带直线
                Dim linePs(1) As CadLib.PointDouble
                linePs(0) = CType(obj, PolyLineBlock).ps(0)
                linePs(1) = CType(obj, PolyLineBlock).ps(1)

                Dim Ps1() As PointDouble = Nothing         '后浇带的中间线
                Dim Ps2() As PointDouble = Nothing
                Dim dbhjdWidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(type))
                GraphySizeClass.GetGirderPs(linePs(0), linePs(1), dbhjdWidth / 2, Ps1, Ps2)
                ChangeNameHJD(RealHJDCNO, fid, Ps1, Ps2, type)
            Else                                                                 '...底板后浇带弧线
                Dim arcretGraphy As CadLib.ArcBlock = New CadLib.ArcBlock
                arcretGraphy = CType(obj, CadLib.ArcBlock)
                ' The arc's center and radius are recovered from its bounding rectangle.
                Dim OriginPt As PointDouble = GetOriginPtByMbr(arcretGraphy.DblMbr)
                Dim radiusss As Double = GetRadiusByMbr(arcretGraphy.DblMbr)

                ' The stored angles are mirrored and swapped. For example, stored 30 to 120
                ' becomes 240 to 330, the form ChangeNameArcHJD and the arc builders take.
                Dim StartAngle As Double = 360 - arcretGraphy.EndAng
                Dim EndAngle As Double = 360 - arcretGraphy.StartAng
                Dim dbhjdWidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(type))
                ChangeNameArcHJD(RealHJDCNO, fid, OriginPt, radiusss, StartAngle, EndAngle, dbhjdWidth / 2, type)
            End If
            ' The old fid is deleted only after the replacement exists, because the rename reads
            ' the old label's pen and parameters by fid.
            Delete(RealHJDCNO, fid)
        Next
        CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        ' Resets all per-input state: types, trace points, preview flag and chord points. The
        ' polyline tool is armed again, so the next input starts from scratch.
        Curtypes = Nothing
        CadObj.SetTool(ToolInfo.DrawPolyline, Nothing, True)
        CadObj.SetTipInfo(TipType.NoType, "", "")
        CadObj.SetStatusTip("请拾取点")
        CadObj.SetCursor(CursorType.crNone)
        CadObj.ResetTracePS()
        MouseMoveFlag = False
        ReDim Ps(1)
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Builds the geometry for one new straight strip at half its type's width and appends it.
    ''' Nothing is appended when no alignment is chosen in HJDAttribute.
    ''' </summary>
    Public Sub DrawGirder(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim Ps1() As PointDouble = Nothing         '后浇带的中间线
        Dim Ps2() As PointDouble = Nothing
        Dim dbGirderWidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(type))
        GetGirderPs(pt1, pt2, dbGirderWidth / 2, Ps1, Ps2)
        If HJDAttribute.ComboLeftWidth.Text = "" Then
            Exit Sub
        End If
        ApendHJD(Ps1, Ps2, type)
    End Sub

    ''' <summary>
    ''' width is the half-width. MidGirderPs is the center line; FillGirderPs is the closed outline
    ''' whose edges are offset from the picked line according to the alignment text. With an empty
    ''' alignment only the center line is set, and the attribute window is shown.
    ''' </summary>
    Public Sub GetGirderPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, _
                                ByVal width As Integer, _
                                    ByRef MidGirderPs() As PointDouble, _
                                        ByRef FillGirderPs() As PointDouble)

        ReDim MidGirderPs(1)
        ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1
        MidGirderPs(1) = pt2

        Dim dbx As PointDouble() = New PointDouble(1) {}
        Dim dbj As PointDouble() = New PointDouble(1) {}
        dbx(0) = pt1
        dbx(1) = pt2
        dbj(0) = pt1
        dbj(1) = pt2
        If HJDAttribute.ComboLeftWidth.Text = "" Then
            HJDAttribute.Show()
            Exit Sub
        End If
        ' "居中" keeps the picked line as the center and places the edges width on each side.
        If HJDAttribute.ComboLeftWidth.Text = "居中" Then
            MathClass.MoveByCross(MidGirderPs(0), MidGirderPs(1), 0)
            MathClass.MoveByCross(dbx(0), dbx(1), width)
            MathClass.MoveByCross(dbj(0), dbj(1), -width)
        ElseIf HJDAttribute.ComboLeftWidth.Text = "靠左" Then
            Dim angle1 As Double = GetLineAngle(pt1, pt2)
            Dim angle As Double = angle1 - 90
            MidGirderPs(0) = GetExtendPt(pt1, angle, width)
            MidGirderPs(1) = GetExtendPt(pt2, angle, width)
            dbx(0) = GetExtendPt(pt1, angle, width * 2)
            dbx(1) = GetExtendPt(pt2, angle, width * 2)
            dbj(0) = GetExtendPt(pt1, angle, 0)
            dbj(1) = GetExtendPt(pt2, angle, 0)

        ElseIf HJDAttribute.ComboLeftWidth.Text = "靠右" Then
            Dim angle1 As Double = GetLineAngle(pt1, pt2)
            Dim angle As Double = angle1 + 90
            MidGirderPs(0) = GetExtendPt(pt1, angle, width)
            MidGirderPs(1) = GetExtendPt(pt2, angle, width)
            dbx(0) = GetExtendPt(pt1, angle, width * 2)
            dbx(1) = GetExtendPt(pt2, angle, width * 2)
            dbj(0) = GetExtendPt(pt1, angle, 0)
            dbj(1) = GetExtendPt(pt2, angle, 0)
        Else
            ' Any other text uses HJDAttribute.Param as the offset of the picked line from one
            ' edge. With width 150 and Param 100, the edges lie at 200 and -100 and the center at
            ' 50.
            MathClass.MoveByCross(MidGirderPs(0), MidGirderPs(1), width - CInt(HJDAttribute.Param))
            MathClass.MoveByCross(dbx(0), dbx(1), width * 2 - CInt(HJDAttribute.Param))
            MathClass.MoveByCross(dbj(0), dbj(1), -CInt(HJDAttribute.Param))
        End If

        ' The outline runs dbx(0), dbx(1), dbj(1), dbj(0) and back to dbx(0). Points 1 and 2 lie
        ' across the width at pt2, which is why EditGirder measures the width between them.
        FillGirderPs(0) = dbx(0)
        FillGirderPs(1) = dbx(1)
        FillGirderPs(2) = dbj(1)
        FillGirderPs(3) = dbj(0)
        FillGirderPs(4) = dbx(0)

    End Sub

    ''' <summary>
    ''' Returns the first value of the mapping for pubid, or 0 when there is none; a zero width
    ''' gives a strip with no offset. Callers halve the result before building geometry.
    ''' </summary>
    Public Function GetHJDWidth(ByVal pubid As Integer) As Integer
        Dim ret() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, ret)
        If ret Is Nothing Then
            Return 0
        End If
        Return ret(0)
    End Function

    '对底板后浇带进行偏移的功能(圆弧当做单构件处理)
    Public Sub OffGirder(ByVal fno As Integer, _
                                    ByVal fid As Integer, _
                                        ByVal OffLength As Double, _
                                            ByVal outpt As PointDouble, _
                                                ByVal type As Integer)
        ' Offsets a straight strip in place. The record, the item ids and the property row are
        ' read first, and a failed lookup ends the method. Only a straight center line is rebuilt,
        ' from the points given to GetLinePoint with OffLength and outpt, keeping the same fid.
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)

        If obj Is Nothing Then
            Exit Sub
        End If
        Dim status As Integer = 0
        Dim itemnoid As Integer
        Dim PropertyNoid As Integer
        Dim pt1 As New PointDouble             '........节点
        Dim pt2 As PointDouble
        Dim itemNo As String = ""         '........拓展值
        Dim Upheight1 As String = ""
        Dim rec As GraphyRec = New GraphyRec()
        CadObj.GetRecByfid(fno, fid, rec)

        itemnoid = 0
        PropertyNoid = 0
        Dim item_no As Integer = rec.status

        Dim ret As Boolean
        Dim itemparam_no As Integer = 0
        Dim itemno1 As Integer = 0

        ret = Getlay_cpt_itemIds(item_no, itemnoid, itemparam_no, itemno1, PropertyNoid)
        If ret = False Then
            Exit Sub
        End If

        '取数
        ret = Getlay_cpt_property(itemnoid, pt1, itemNo, pt2, Upheight1, Nothing, Nothing, status)
        If ret = False Then
            Exit Sub
        End If

        If TypeOf obj Is PolyLineBlock Then
            Dim ReSmplGraphy1 As PolyLineBlock = CType(obj, PolyLineBlock)

            Dim replpt1 As PointDouble = ReSmplGraphy1.ps(0)
            Dim replpt2 As PointDouble = ReSmplGraphy1.ps(1)
            GetLinePoint(replpt1, replpt2, OffLength, outpt)
            EditGirder(fno, fid, replpt1, replpt2, type, status, itemNo, Upheight1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a straight strip in place from its center line pt1-pt2. It recomputes the outline
    ''' at half the type's width and hands everything to EditL.
    ''' </summary>
    Private Sub EditGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, _
                           ByVal type As Integer, ByVal IsProper As Integer, ByVal upHeigth1 As String, ByVal upheigth2 As String)
        Dim Fillps() As PointDouble = Nothing
        Dim Midps() As PointDouble = Nothing
        Dim dbwidth As Integer = GetHJDWidth(DBOperationClass.GetPubId(type))
        GraphySizeClass.GetGirderPs(pt1, pt2, dbwidth / 2, Fillps, Midps)
        EditL(Fillps, Midps, fno, fid, type)
    End Sub

    ''' <summary>
    ''' Allocates the next item, property and parameter ids and links them. The property row gets
    ''' the given values and zero coordinates. The returned item number becomes the record's status.
    ''' </summary>
    Public Function ApendHJDParam(ByVal IsProper As Integer, _
                  ByVal upheight1 As String, _
                      ByVal upheight2 As String, _
                          ByVal downheight As String) As Integer


        Dim item_no As Integer = GetLay_cpt_itemNextId()
        Dim property_no As Integer = GetLay_cpt_propertyNextId()
        Dim itemparam_no As Integer = GetLay_ParamNextId()
        Insertlay_cpt_item(item_no, property_no, 0, 0, itemparam_no)
        Insertlay_cpt_property(property_no, IsProper, upheight1, upheight2, downheight, vbNullString, 0, 0, 0, 0)
        Return item_no

    End Function

    ''' <summary>
    ''' Rename of a straight strip: parameters are copied from the old fid, and the center line,
    ''' outline and label are appended under a new fid. The label reuses the old label's pen, so the
    ''' old fid must still exist; ChangeNameCPT deletes it afterwards.
    ''' </summary>
    Private Sub ChangeNameHJD(ByVal fno As Integer, ByVal fid As Integer, ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim item_no As Integer
        Dim OutBordStr As String = ""

        item_no = EditLayParam(CadObj, fno, fid)
        Dim retGrapy As GraphyRec = New GraphyRec
        retGrapy.status = item_no
        retGrapy.fid = ProjFid.NextVal()
        retGrapy.type = type
        retGrapy.caption = GetNameByType(type)
        Dim fNullindex As Integer = GetLayPenCode(retGrapy.type)
        AddLines(fno, retGrapy, CadObj, ps1, fNullindex, 0)
        AddLines(fno + 1, retGrapy, CadObj, ps2, fNullindex, fNullindex)
        Dim fontObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)

        AddLineFont(fno + 2, retGrapy, CadObj, ps1(0), ps1(1), GetHJDWidth(DBOperationClass.GetPubId(retGrapy.type)), fontObj.PenCode)

    End Sub

    ''' <summary>
    ''' Appends a new straight strip with fresh parameter rows, a new fid and the type's pen. The
    ''' label's width argument is the full stored width, not the half used for geometry.
    ''' </summary>
    Private Sub ApendHJD(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)
        Dim item_no As Integer
        Dim OutBordStr As String = ""

        item_no = ApendHJDParam(1, OutBordStr, OutBordStr, "")
        Dim retGrapy As GraphyRec = New GraphyRec
        retGrapy.status = item_no
        retGrapy.fid = ProjFid.NextVal()
        retGrapy.type = type
        retGrapy.caption = GetNameByType(type)
        Dim fNullindex As Integer = GetLayPenCode(retGrapy.type)

        AddLines(RealHJDCNO, retGrapy, CadObj, ps1, fNullindex, 0)
        AddLines(RealHJDCNO1, retGrapy, CadObj, ps2, fNullindex, fNullindex)
        AddLineFont(RealHJDFCNO, retGrapy, CadObj, ps1(0), ps1(1), GetHJDWidth(DBOperationClass.GetPubId(retGrapy.type)), fNullindex)

    End Sub

    ''' <summary>
    ''' Rebuilds in place every strip whose type maps to pubid, on the supplied CAD object. Straight
    ''' strips are redrawn through EditL and arcs through EditArcL, all at half the width stored for
    ''' pubid and under their existing fids.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim types() As Integer = Nothing
        Dim fids() As Integer
        Dim nos() As Integer = Nothing
        Dim ps1(), ps2() As CadLib.PointDouble

        DBOperationClass.GetTypebyPubId(pubid, types, nos)
        If nos Is Nothing Then Exit Sub
        fids = Nothing
        For i As Integer = 0 To nos.Length - 1
            Dim fno As Integer = GetRealCNO(types(i), HJDCNO)
            GetFidsByType(fno, CadObj, nos(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then Continue For
            For j As Integer = 0 To fids.Length - 1
                Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fids(j))
                If obj Is Nothing Then Continue For
                Dim dblhdjwidth As Integer = GetHJDWidth(pubid)
                If TypeOf obj Is PolyLineBlock Then
                    ps2 = Nothing
                    ps1 = Nothing
                    GraphySizeClass.GetGirderPs(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1), dblhdjwidth / 2, ps2, ps1)

                    EditL(ps2, ps1, fno, fids(j), nos(i))
                Else
                    Dim ORIGIONpT As New PointDouble
                    Dim Radiusjs As Double = 0
                    Dim StartAngle As Double = 0
                    Dim EndAngle As Double = 0

                    ORIGIONpT = GetOriginPtByMbr(CType(obj, CadLib.ArcBlock).DblMbr)
                    Radiusjs = GetRadiusByMbr(CType(obj, CadLib.ArcBlock).DblMbr)
                    ' This is the same mirrored angle conversion that ChangeNameCPT uses.
                    StartAngle = 360 - CType(obj, CadLib.ArcBlock).EndAng
                    EndAngle = 360 - CType(obj, CadLib.ArcBlock).StartAng


                    EditArcL(ORIGIONpT, Radiusjs, StartAngle, EndAngle, dblhdjwidth / 2, fno, fids(j), nos(i))
                End If
            Next
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copies strips from paper yPaperId to mPaperId. The target's three layers are cleared and the
    ''' layer set up again before copying. For each id from CopyCom, every matching source fid is
    ''' appended to the target's three layers under one new fid. The CadObj parameter hides the
    ''' field of the same name.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim rrFno(2) As Integer
        rrFno(0) = CadObj.GetRealFno(mPaperId, HJDCNO)
        rrFno(1) = CadObj.GetRealFno(mPaperId, HJDCNO1)
        rrFno(2) = CadObj.GetRealFno(mPaperId, HJDFCNO)
        Dim penno As Integer = GetLayPenCode(comptype)
        ClearLayer(rrFno, penno, CadObj)
        InitLayer("底板后浇带", mPaperId)
        Dim ids() As Integer = Nothing
        Dim types() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, ids, types)
        Dim fno As Integer = 0
        Dim mfno As Integer = 0
        fno = CadObj.GetRealFno(yPaperId, HJDCNO)
        mfno = CadObj.GetRealFno(mPaperId, HJDCNO)
        If ids Is Nothing Then
            Exit Sub
        End If
        For j As Integer = 0 To ids.Length - 1 Step 1
            Dim pyfids() As Integer = Nothing
            Dim getypeInstyle As Integer
            Dim getfid As Integer
            Dim afterfid As Integer
            ' Source objects are selected by field 2 of their record matching ids(j).
            CadObj.GetFidsByField(fno, pyfids, 2, ids(j))
            If pyfids Is Nothing OrElse pyfids.Length = 0 Then
                Continue For
            Else
                getypeInstyle = types(j)
                Dim argree As GraphyRec = New GraphyRec
                argree.caption = GetNameByType(getypeInstyle)
                argree.type = getypeInstyle
                For ic As Integer = 0 To pyfids.Length - 1 Step 1
                    Dim nstatus As Integer = 0
                    getfid = pyfids(ic)
                    afterfid = ProjFid.NextVal()
                    ' Each copy gets its own parameter rows, copied from the source fid. The same
                    ' record is then used for all three layer objects, so they stay linked.
                    nstatus = EditLayParam(CadObj, fno, getfid, 0, 0)

                    argree.status = nstatus
                    argree.fid = afterfid
                    Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, getfid)
                    CadObj.AppendObject(mfno, obj, argree)
                    obj = CadObj.GetObjValue(fno + 1, getfid)
                    CadObj.AppendObject(mfno + 1, obj, argree)
                    obj = CadObj.GetObjValue(fno + 2, getfid)
                    CadObj.AppendObject(mfno + 2, obj, argree)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds an arc strip in place under the same fid. Parameters are copied through
    ''' EditLayParam, the center arc and the outline of end caps plus inner and outer arcs are
    ''' edited, and a fresh text label carries the type's caption.
    ''' </summary>
    Public Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim item_no As Integer = EditLayParam(CadObj, fno, fid)
        Dim pt1Pts() As CadLib.PolyLineBlock
        Dim textObj As CadLib.TextObjectBlock
        Dim defRec As New GraphyRec
        defRec.fid = fid
        defRec.type = type
        defRec.status = item_no
        defRec.caption = GetNameByType(type)
        EditArc(fno, defRec, CadObj, Originpt, Radius, startAngle, EndAngle)
        ReDim pt1Pts(1)
        Dim Ps1() As PointDouble = Nothing
        Dim Ps2() As PointDouble = Nothing
        GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, Ps1)
        GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, Ps2)
        pt1Pts(0) = LineObj(Ps1(0), Ps2(0))
        pt1Pts(1) = LineObj(Ps1(1), Ps2(1))
        Dim arbr() As ArcBlock
        ReDim arbr(1)
        arbr(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
        arbr(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
        EditUnion(fno + 1, defRec, CadObj, pt1Pts, arbr)

        textObj = New CadLib.TextObjectBlock
        textObj.TextStr = defRec.caption
        textObj.TextSize = FontSize
        ' The label is set off from the arc by 200 plus Ply. For example, Ply 150 gives 350.
        CalcArcLabPos(textObj, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
        CadObj.EditObject(fno + 2, defRec.fid, CType(textObj, CadLib.GraphicsBlock), defRec)
    End Sub
    ''' <summary>
    ''' Rebuilds a straight strip in place: its parameters are copied, then the center line from
    ''' ps1(0)-ps1(1), the outline from ps2, and the label. ps2 must hold at least four points.
    ''' </summary>
    Public Sub EditL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim item_no As Integer

        item_no = EditLayParam(CadObj, fno, fid)

        Dim retGrapy As GraphyRec = New GraphyRec
        retGrapy.status = item_no
        retGrapy.fid = fid
        retGrapy.type = type

        retGrapy.caption = GetNameByType(type)
        EditLine(fno, retGrapy, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, retGrapy, CadObj, ps2)
        ' The label edge is chosen by comparing the Y of ps2(0) and ps2(3): the higher one selects
        ' ps2(0)-ps2(1), otherwise ps2(2)-ps2(3) is used. The chosen pair is passed with the
        ' larger X first.
        If ps2(0).Y > ps2(3).Y Then
            If ps2(0).X > ps2(1).X Then
                EditFont(fno + 2, retGrapy, CadObj, ps2(0), ps2(1))
            Else
                EditFont(fno + 2, retGrapy, CadObj, ps2(1), ps2(0))
            End If
        Else
            If ps2(2).X > ps2(3).X Then
                EditFont(fno + 2, retGrapy, CadObj, ps2(2), ps2(3))
            Else
                EditFont(fno + 2, retGrapy, CadObj, ps2(3), ps2(2))
            End If
        End If
    End Sub

End Class
