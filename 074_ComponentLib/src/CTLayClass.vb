' Rebuilds one picked sill object (pen code of layer "窗台") as a longer piece that rests on the
' wall past each end of its parent opening. LeftClick locks exactly one sill and reads the two end
' points of its parent opening into IntGZpt. The first confirmed value goes to CTLay1 and the
' second to CTLay2. The second value also triggers SetCTPS for a straight parent or SetArcCTPS for
' an arc parent, which turn the ends, the lengths and the wall thickness into six points.
' EditCTLay or EditArcCTLay then write those points to layer numbers fno, fno+1 and fno+2, and
' CTGZFlag and LeftMouse carry the step between calls until the edit finishes.
Imports CadLib
Imports CadLib.CadOperFunc
Imports CadLib.PointDouble
Imports CadLib.GraphyRec
Imports Func
Imports Func.DBOperationClass
Imports Func.ComponentConfig
Imports Func.ComponentMath
Imports Func.BaseDataStruct
Imports Func.GraphySizeClass

Partial Public Class CTLayClass
    Inherits QFGGirderClass


    Private CTGZFlag As Boolean = False 'false:设置圈梁一端搁置 true: 设置构件的另一端的搁置
    ''' <summary>
    ''' True once LeftClick has locked exactly one sill; while True further left clicks are ignored,
    ''' and while False a right click cancels instead of confirming.
    ''' </summary>
    Private LeftMouse As Boolean = False
    ''' <summary>
    ''' As SetCTPS fills it, 0 and 1 are the ends of the extended centre line, 2/3 are offset to one
    ''' side by half the wall thickness, and 4/5 are offset to the other side by CTWdith; EditCTLay
    ''' joins 2-3, 4-5, 2-4 and 3-5 into a closed outline.
    ''' </summary>
    Private CTPs(5) As PointDouble '0 1 一段搁置2 3 另一端搁置  4 5 圈梁长度
    ''' <summary>
    ''' Same roles for the arc case: 0/1 lie on the parent arc's radius, 2/3 on that radius minus
    ''' half the wall, and 4/5 on that radius plus CTWdith.
    ''' </summary>
    Private ArcCTPs(5) As PointDouble
    Private CTLay1 As Integer = 0   '两端搁置的长度
    Private CTLay2 As Integer = 0   '两端搁置的长度

    ''' <summary>
    ''' LockFno and LockFid are set in LeftClick and read only when the second length is confirmed.
    ''' </summary>
    Private LockFno As Integer
    Private LockFid As Integer
    Private LockWallPly As Integer
    Private CTWidth As Integer

    ''' <summary>
    ''' GetGZIntPt fills both entries; SetCTPS reads them, so a sill must be locked before the
    ''' second length is confirmed.
    ''' </summary>
    Private IntGZpt(1) As PointDouble   '洞口两端的点  计算洞口的语句放入赋值框图时执行

    ''' <summary>
    ''' Any key abandons the current pick and clears the preview.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        DeleteTempDrawing()
        ResetState()
    End Sub
    Public Overrides Sub Init()
        ' The first CNOArry holds only the two layer numbers being made visible.
        InitLayer("临时图层")
        InitLayer("圈,反,过梁")
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(BaseComponet.TCNO)
        CNOArry(1) = GetRealCNO(BaseComponet.TFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        ' ReDim without Preserve drops the visibility list; from here CNOArry is the set of three
        ' layer numbers the pick tool may select from.
        ReDim CNOArry(2)
        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        DeleteTempDrawing()

        CadObj.SetTool(ToolInfo.拾取图元, CNOArry, True)
        CadObj.SetTipInfo(TipType.普通, "请选择窗台", "")
        CadObj.SetCursor(CursorType.Kit)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Non-numeric input is ignored and leaves the stage unchanged.
        If Not IsNumeric(Value1) Then
            Exit Sub
        End If
        ' First value: store CTLay1 and preview the opposite end, IntGZpt(1), where the second
        ' length will apply.
        If CTGZFlag = False Then
            CTLay1 = CType(Value1, Integer)
            CTGZFlag = True
            DeleteTempDrawing()
            TempDrawing(IntGZpt(1)) '临时画圆梁
        Else
            CTLay2 = CType(Value1, Integer)
            DeleteTempDrawing()
            ' If the locked object can no longer be read, CTGZFlag stays True, so the next value
            ' retries the second stage.
            Dim BaseRec As Graphicsblock = CadObj.GetObjValue(LockFno, LockFid)
            If Not BaseRec Is Nothing Then
                If TypeOf BaseRec Is PolyLineBlock Then
                    ' The step is opened and the edit written only when the points were computed;
                    ' a failed computation still resets the pick.
                    If SetCTPS(LockFno, LockFid) = True Then
                        CadObj.NewStep()
                        EditCTLay(LockFno, LockFid)
                    End If
                Else    '圈梁
                    If SetArcCTPS(LockFno, LockFid) = True Then
                        CadObj.NewStep()
                        EditArcCTLay(LockFno, LockFid)
                    End If
                End If
                CadObj.ClearSelected(True)
                CadObj.SetTipInfo(TipType.普通, "请选择窗台", "")
                CadObj.SetTool(ToolInfo.拾取图元, Nothing, True)
                CadObj.SetCursor(CursorType.Kit)
                CTGZFlag = False
                LeftMouse = False
            End If
        End If
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Without a locked sill this cancels like a key press; with one it runs the same two-stage
    ''' step as TextEnter with no typed value.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If LeftMouse = False Then
            KeyPress(0)
            Exit Sub
        End If

        Dim Value1 As String = Nothing
        Dim Value2 As String = Nothing
        If CTGZFlag = False Then
            ' Value1 is Nothing, so the conversion yields 0 and this end gets a zero bearing
            ' length.
            CTLay1 = CType(Value1, Integer)
            CTGZFlag = True
            DeleteTempDrawing()
            TempDrawing(IntGZpt(1)) '临时画圆梁
        Else
            CTLay2 = CType(Value1, Integer)
            DeleteTempDrawing()
            Dim BaseRec As Graphicsblock = CadObj.GetObjValue(LockFno, LockFid)
            If Not BaseRec Is Nothing Then
                If TypeOf BaseRec Is PolyLineBlock Then
                    If SetCTPS(LockFno, LockFid) = True Then
                        CadObj.NewStep()
                        EditCTLay(LockFno, LockFid)
                    End If
                Else    '圈梁
                    If SetArcCTPS(LockFno, LockFid) = True Then
                        CadObj.NewStep()
                        EditArcCTLay(LockFno, LockFid)
                    End If
                End If
                CadObj.ClearSelected(True)
                CadObj.SetTipInfo(TipType.普通, "请选择窗台", "")
                CadObj.SetTool(ToolInfo.拾取图元, Nothing, True)
                CadObj.SetCursor(CursorType.Kit)
                CTGZFlag = False
                LeftMouse = False
            End If
        End If
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If LeftMouse = True Then
            Exit Sub
        End If

        ' Refreshes CadObj.SelectFid before FilterFid narrows it; a Nothing or empty result ends
        ' the click.
        CadObj.GetSelectedObj()
        Dim FidArr() As Integer = Nothing
        FilterFid(CadObj.SelectFid, FidArr)
        If FidArr Is Nothing Then
            Exit Sub
        End If
        If FidArr.Length = 0 Then
            Exit Sub
        End If

        '检查是否有窗台

        Dim ReadyDelFidArr() As Integer = Nothing
        Dim BaseRec As Graphicsblock
        ' Keeps only the ids whose record in RealQFGLCNO carries the pen code of layer "窗台",
        ' growing the array one slot at a time.
        For i As Integer = 0 To FidArr.Length - 1
            BaseRec = CadObj.GetObjValue(RealQFGLCNO, FidArr(i))
            If BaseRec Is Nothing Then
                Continue For
            End If
            If BaseRec.PenCode = GetLayPenCode("窗台") Then
                If ReadyDelFidArr Is Nothing Then
                    ReDim ReadyDelFidArr(0)
                    ReadyDelFidArr(0) = FidArr(i)
                Else
                    ReDim Preserve ReadyDelFidArr(ReadyDelFidArr.Length)
                    ReadyDelFidArr(ReadyDelFidArr.Length - 1) = FidArr(i)
                End If
            End If
        Next

        If Not ReadyDelFidArr Is Nothing Then
            ' Only exactly one match locks the pick; zero or several matches leave the state
            ' unchanged so the user can pick again.
            If ReadyDelFidArr.Length = 1 Then
                LeftMouse = True

                LockFno = RealQFGLCNO
                LockFid = ReadyDelFidArr(0)
                GetGZIntPt(ReadyDelFidArr(0))   '注意该语句的执行时机
                ' Previews the first end; the second-stage preview in TextEnter uses IntGZpt(1).
                TempDrawing(IntGZpt(0))
                Dim rec As New GraphyRec
                If CadObj.GetRecByfid(RealQFGLCNO, ReadyDelFidArr(0), rec) = False Then
                    Exit Sub
                End If
                ' The default offered for the length comes from the sill type's "单边搁置长度"
                ' parameter.
                CadObj.SetTipInfo(TipType.参数输入, "请输入长度", GetInsProperPapram(rec.type, "单边搁置长度"))
                CadObj.Repaint(1)
            End If
        End If
    End Sub

    Public Overrides Sub Leave()
        ClearState()
    End Sub
    ''' <summary>
    '''  确认时要用
    ''' </summary>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGZIntPt(ByVal fid As Integer) As Boolean
        ' Pno and Pfid receive the parent opening from GetDoorPfid.
        Dim Pfid As Integer
        Dim Pno As Integer
        Dim BaseRec As Graphicsblock = CadObj.GetObjValue(RealQFGLCNO, fid)
        If BaseRec Is Nothing Then
            Return False
        End If
        If GetDoorPfid(RealQFGLCNO, fid, Pno, Pfid) = False Then
            Return False
        End If
        Dim BaseRec1 As Graphicsblock = CadObj.GetObjValue(Pno, Pfid)

        ' The type is tested on the sill but the geometry is read from the parent. A straight
        ' parent gives its first two vertices; an arc parent gives its end points with angles
        ' mapped as 360 - EndAng and 360 - StartAng, the same mapping SetArcCTPS uses.
        If TypeOf BaseRec Is PolyLineBlock Then
            IntGZpt(0) = CType(BaseRec1, PolyLineBlock).ps(0)
            IntGZpt(1) = CType(BaseRec1, PolyLineBlock).ps(1)

        Else
            GetArcTowPs(GetOriginPtByMbr(CType(BaseRec1, ArcBlock).DblMbr), GetRadiusByMbr(CType(BaseRec1, ArcBlock).DblMbr), 360 - CType(BaseRec1, ArcBlock).EndAng, 360 - CType(BaseRec1, ArcBlock).StartAng, IntGZpt)
        End If
    End Function
    ''' <summary>
    '''  确认时调用 设置圈梁搁置的四个点
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCTPS(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        If CadObj.GetRecByfid(fno, fid, rec) = False Then
            Return False
        End If

        ' ps1 holds the mapped values for the sill's type; only ps1(0) is used, and it is split
        ' into half the wall thickness plus CTWdith.
        Dim ps1() As Integer = Nothing
        GetMapInfoById(GetPubId(rec.type), ps1)
        If ps1 Is Nothing Then
            Return False
        End If
        If ps1.Length = 0 Then
            Return False
        End If

        Dim BaseRec As Graphicsblock = CadObj.GetObjValue(fno, fid)
        If BaseRec Is Nothing Then
            Return False
        End If
        Dim Pno As Integer
        Dim pfid As Integer
        If GetDoorPfid(fno, fid, Pno, pfid) = False Then
            Return False
        End If

        ' rec is reused for the parent opening, whose first mapped value ps2(0) enters the length.
        Dim ps2() As Integer = Nothing
        If CadObj.GetRecByfid(Pno, pfid, rec) = False Then
            Return False
        End If
        GetMapInfoById(GetPubId(rec.type), ps2)
        If ps2 Is Nothing Then
            Return False
        End If
        If ps2.Length = 0 Then
            Return False
        End If

        Dim WallNo As Integer
        Dim WallFid As Integer
        ' GetWallPlyByFid returns -1 when the host wall's thickness cannot be read.
        If GetWallfid(Pno, pfid, WallNo, WallFid) = False Then
            Return False
        End If
        Dim ply As Integer = GetWallPlyByFid(WallNo, WallFid)
        If ply = -1 Then
            Return False
        End If
        ' Integer assignment rounds half to even: ply 240 gives 120, and ply 245 gives 122.5,
        ' which becomes 122.
        Dim WallHalfWdith As Integer = ply / 2
        Dim CTWdith As Integer
        If ply = -1 Then
            Return False
        End If
        ' Example: ps1(0) = 300 and ply = 240 give CTWdith = 300 - 120 = 180.
        CTWdith = ps1(0) - WallHalfWdith
        ' Example: ps2(0) = 1500 with both lengths 240 gives lay = 1980; only the branch below
        ' uses it.
        Dim lay As Integer = ps2(0) + CTLay1 + CTLay2
        Dim GirderAng As Double = GetCTdirection(fno, fid)
        ' A positive GirderAng offsets the points along that angle directly; otherwise the shape
        ' is built along +X and then rotated.
        If GirderAng > 0.0 Then '门窗转角后
            ' Each end point is moved by its own length, with the opening's point order swapped
            ' for the second end.
            Dim newpt1 As PointDouble = GetExtendPt(IntGZpt(1), IntGZpt(0), CTLay1)
            Dim newpt2 As PointDouble = GetExtendPt(IntGZpt(0), IntGZpt(1), CTLay2)
            CTPs(0) = newpt1
            CTPs(1) = newpt2
            CTPs(2) = GetExtendPt(CTPs(0), GirderAng + 180, WallHalfWdith)
            CTPs(3) = GetExtendPt(CTPs(1), GirderAng + 180, WallHalfWdith)
            CTPs(4) = GetExtendPt(CTPs(0), GirderAng, CTWdith)
            CTPs(5) = GetExtendPt(CTPs(1), GirderAng, CTWdith)
        Else
            Dim newpt1 As PointDouble = GetExtendPt(IntGZpt(1), IntGZpt(0), CTLay1)
            Dim newpt2 As PointDouble = GetExtendPt(IntGZpt(0), IntGZpt(1), CTLay2)
            ' The shape is laid out from newpt1: point 0 lies lay further along X, 2/3 lie
            ' WallHalfWdith below, and 4/5 lie CTWdith above. With the numbers above that is
            ' (x+1980, y), y-120 and y+180.
            CTPs(0).X = newpt1.X + lay
            CTPs(0).Y = newpt1.Y
            CTPs(1) = newpt1
            CTPs(2).X = CTPs(0).X
            CTPs(2).Y = CTPs(0).Y - WallHalfWdith
            CTPs(3).X = CTPs(1).X
            CTPs(3).Y = CTPs(2).Y
            CTPs(4).X = CTPs(0).X
            CTPs(4).Y = CTPs(0).Y + CTWdith
            CTPs(5).X = CTPs(1).X
            CTPs(5).Y = CTPs(0).Y + CTWdith


            ' newpt2 serves only to give the direction; all six points turn about newpt1 so the
            ' X-axis layout lines up with the opening.
            Dim ang As Double = GetLineAngle(newpt2, newpt1)
            Dim i As Integer
            For i = 0 To CTPs.Length - 1
                RotatePoint(CTPs(i), ang, newpt1)
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Arc counterpart of SetCTPS: the same width split, but each bearing length becomes an angle
    ''' on the parent arc's radius.
    ''' </summary>
    Public Function SetArcCTPS(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        If CadObj.GetRecByfid(fno, fid, rec) = False Then
            Return False
        End If

        Dim ps1() As Integer = Nothing
        GetMapInfoById(GetPubId(rec.type), ps1)
        If ps1 Is Nothing Then
            Return False
        End If
        If ps1.Length = 0 Then
            Return False
        End If

        '内外搁置
        Dim arc1, arc2 As Double

        Dim Pno As Integer
        Dim pfid As Integer
        If GetDoorPfid(fno, fid, Pno, pfid) = False Then
            Return False
        End If

        Dim ArcRec As Graphicsblock = CadObj.GetObjValue(Pno, pfid)
        Dim CurArcPos As PointDouble = GetOriginPtByMbr(CType(ArcRec, ArcBlock).DblMbr)
        Dim CurArcRadius As Double = GetRadiusByMbr(CType(ArcRec, ArcBlock).DblMbr)

        ' Lengths are turned into angles so each end can be extended along the curve.
        arc1 = GetArcAngleByLength(CurArcRadius, CTLay1)
        arc2 = GetArcAngleByLength(CurArcRadius, CTLay2)

        ' Angles are flipped with 360 minus and the span is widened at each end. For example,
        ' StartAng 30, EndAng 90 and arc1 = arc2 = 5 give sang 265 and eang 335.
        Dim sang As Double = 360 - CType(ArcRec, ArcBlock).EndAng - arc1
        Dim eang As Double = 360 - CType(ArcRec, ArcBlock).StartAng + arc2
        Dim ps(1) As PointDouble
        Dim WallNo As Integer
        Dim WallFid As Integer
        If GetWallfid(Pno, pfid, WallNo, WallFid) = False Then
            Return False
        End If
        Dim ply As Integer = GetWallPlyByFid(WallNo, WallFid)
        If ply = -1 Then
            Return False
        End If
        Dim WallHalfWdith As Integer = ply / 2
        Dim CTWdith As Integer
        If ply = -1 Then
            Return False
        End If
        CTWdith = ps1(0) - WallHalfWdith
        ' The three radii share the same angles. For example, R 3000 with half wall 120 and
        ' CTWdith 180 gives 3000, 2880 and 3180.
        GetArcTowPs(CurArcPos, CurArcRadius, sang, eang, ps)
        ArcCTPs(0) = ps(0)
        ArcCTPs(1) = ps(1)
        GetArcTowPs(CurArcPos, CurArcRadius - WallHalfWdith, sang, eang, ps)
        ArcCTPs(2) = ps(0)
        ArcCTPs(3) = ps(1)
        GetArcTowPs(CurArcPos, CurArcRadius + CTWdith, sang, eang, ps)
        ArcCTPs(4) = ps(0)
        ArcCTPs(5) = ps(1)

        Return True
    End Function

    ''' <summary>
    ''' lay from EditLayParam goes into status, and the caption is copied from the RealQFGLFCNO
    ''' record with the same fid. The centre line goes to fno, the outline to fno+1 and a label to
    ''' fno+2.
    ''' </summary>
    Private Sub EditCTLay(ByVal fno As Integer, ByVal fid As Integer)
        Dim lay As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealQFGLCNO, fid, rec)

        Dim Rec1 As New GraphyRec
        CadObj.GetRecByfid(RealQFGLFCNO, fid, Rec1)

        rec.fid = fid
        rec.type = rec.type
        rec.status = lay
        rec.caption = Rec1.caption

        EditLine(fno, rec, CadObj, CTPs(0), CTPs(1))
        Dim lines(3) As PolyLineBlock
        lines(0) = LineObj(CTPs(2), CTPs(3))
        lines(1) = LineObj(CTPs(4), CTPs(5))
        lines(2) = LineObj(CTPs(2), CTPs(4))
        lines(3) = LineObj(CTPs(3), CTPs(5))
        EditUnion(fno + 1, rec, CadObj, lines, Nothing)
        ' The label value is the distance from 2 to 4. Those points lie on opposite sides of point
        ' 0, so it equals WallHalfWdith + CTWdith, for example 120 + 180 = 300.
        EditLineFont(fno + 2, rec, CadObj, CTPs(0), CTPs(1), CInt(CalcDistance(CTPs(2), CTPs(4))))
    End Sub
    ''' <summary>
    ''' The centre is taken from the sill's own arc, and the sweep from points 0 and 1. The three
    ''' arcs use radii measured to points 0, 2 and 4, and two radial lines close the outline ends.
    ''' </summary>
    Private Sub EditArcCTLay(ByVal fno As Integer, ByVal fid As Integer)
        Dim lay As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealQFGLCNO, fid, rec)

        Dim Rec1 As New GraphyRec
        CadObj.GetRecByfid(RealQFGLFCNO, fid, Rec1)

        rec.fid = fid
        rec.type = rec.type
        rec.caption = Rec1.caption
        rec.status = lay

        Dim BaseRec As Graphicsblock = CadObj.GetObjValue(RealQFGLCNO, fid)
        ' If the sill is no longer readable, nothing is written.
        If BaseRec Is Nothing Then
            Exit Sub
        End If
        Dim origin As PointDouble = GetOriginPtByMbr(CType(BaseRec, ArcBlock).DblMbr)
        Dim newangle, newstartangle As Double
        newangle = GetTowLinesAngle(ArcCTPs(0), ArcCTPs(1), origin)
        newstartangle = GetLineAngle(ArcCTPs(0), origin)
        Dim nradius As Double
        Dim arcs(2) As ArcBlock
        nradius = 0.0#
        nradius = CalcDistance(origin, ArcCTPs(0))
        arcs(0) = ArcObj(origin, nradius, newstartangle, newstartangle + newangle)
        nradius = CalcDistance(origin, ArcCTPs(2))
        arcs(1) = ArcObj(origin, nradius, newstartangle, newstartangle + newangle)
        nradius = CalcDistance(origin, ArcCTPs(4))
        arcs(2) = ArcObj(origin, nradius, newstartangle, newstartangle + newangle)

        Dim lines(1) As PolyLineBlock
        lines(0) = LineObj(ArcCTPs(2), ArcCTPs(4))
        lines(1) = LineObj(ArcCTPs(3), ArcCTPs(5))
        EditUnion(fno + 1, rec, CadObj, lines, arcs)
        nradius = CalcDistance(origin, ArcCTPs(0))
        EditArc(fno, rec, CadObj, origin, nradius, newstartangle, newstartangle + newangle)
        EditArcFont(fno + 2, rec, CadObj, origin, nradius, newstartangle, newstartangle + newangle)
    End Sub

End Class
