' Lets the user cut a selected outline (the prompt asks for a foundation pit) by tracing straight
' segments and three-point arcs, then rebuilds one object for each closed region that results.
' SetInitState puts the tool in selection mode. The first LeftClick stores the chosen fid and
' switches to tracing, after which clicks, TextEnter and KeyPress grow lineObjs and ArcObjs from
' TraceReal while MouseMove draws previews. RightClick copies the outline and the traced geometry
' onto the TCNO layer through GirderBreakClass, and CreateDrawBoard turns each closed region into
' a new object through QGJKKW and deletes the original.
Imports System.Math
Imports Func
Imports CadLib


Public Class JKKWQGClass
    Inherits JKKWClass

    ''' <summary>
    ''' Committed straight cut segments in real coordinates, one for each pair of consecutive trace
    ''' points taken in line mode; SetInitState clears them.
    ''' </summary>
    Dim lineObjs() As LineShape
    ''' <summary>
    ''' Committed arcs, holding the centre, radius and start and end angles returned by
    ''' ThreeEnsureCircle.
    ''' </summary>
    Dim ArcObjs() As ArcShape
    ''' <summary>
    ''' Drawing mode: 0 adds straight segments, and 1 (set by the A key) collects arc points,
    ''' falling back to 0 once the arc is resolved.
    ''' </summary>
    Dim state As Integer = 0
    ''' <summary>
    ''' Arc points: the first two are taken from the trace when the arc starts and the third from
    ''' the next click; Nothing between arcs.
    ''' </summary>
    Dim ps() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Set by the first click after selection, so MouseMove draws nothing until tracing has begun.
    ''' </summary>
    Dim MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True from the first arc point until the arc is resolved; it enables the arc preview.
    ''' </summary>
    Dim MouseMoveArc As Boolean = False
    Dim Msg As String = ""

    ''' <summary>
    ''' fid on the RealJKKWCNO layer; RightClick restarts selection when it is 0.
    ''' </summary>
    Dim Selectfid As Integer = 0
    ''' <summary>
    ''' 0 while waiting for a selection, 1 while tracing cut geometry.
    ''' </summary>
    Dim StepCount As Integer = 0
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()


    End Sub
    ''' <summary>
    ''' Shows both layers and limits the select tool to them. It clears the selection and temporary
    ''' drawing and resets every tracing field, so a new cut starts clean.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = RealJKKWCNO
        CNOArry(1) = RealJKKWFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        CadObj.SetTipInfo(CadLib.TipType.TIP_ID_TIP, "请选择基坑", "")
        CadObj.SetTool(CadLib.ToolInfo.TOOL_SELECT, CNOArry, True)

        CadObj.SetCursor(CadLib.CursorType.CURSOR_ID_SELECT)
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        ArcObjs = Nothing
        lineObjs = Nothing
        Selectfid = 0
        StepCount = 0
        MouseMoveFlag = False
        state = 0
        ps = Nothing
        MouseMoveArc = False
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' A typed point is handled like a line-mode click, joining the second-last trace point to the
    ''' last; Value1 and Value2 are not read.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If CadObj.TraceReal.Length = 1 Then Exit Sub
        If lineObjs Is Nothing Then
            ReDim lineObjs(0)
        Else
            ' Using the old length as the new upper bound grows the array by one, e.g. length 2
            ' becomes 3 with the new slot at index 2.
            ReDim Preserve lineObjs(lineObjs.Length)

        End If

        lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        CadObj.SetTipInfo(CadLib.TipType.TIP_ID_STATUS_BAR, "", "")
        CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 1 Then
            ' With fewer than two trace points there is nothing to cut, so the command is
            ' cancelled as with Esc.
            If CadObj.TraceReal.Length < 2 Then
                KeyPress(27)
                Exit Sub
            End If
            If Selectfid = 0 Then
                SetInitState()
                Exit Sub
            End If
            Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(Me.RealJKKWCNO, Selectfid)
            If obj Is Nothing Then Exit Sub
            Dim Break As Func.GirderBreakClass
            Break = New Func.GirderBreakClass
            Break.CadObj = CadObj
            ' All geometry goes to the TCNO layer so CloseClass can later find the closed regions
            ' it forms.
            Break.fno = GetRealCNO(BaseComponet.TCNO)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                Dim i As Integer
                For i = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 2
                    Break.DrawLine(CType(obj, CadLib.PolyLineBlock).ps(i), CType(obj, CadLib.PolyLineBlock).ps(i + 1), 0)
                Next
            ElseIf TypeOf obj Is CadLib.UnionBlock Then
                Dim i As Integer
                ' data is read as a 1-based collection; each member is drawn as a two-point line
                ' if it is a polyline, otherwise as an arc.
                For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                    Dim subobj As CadLib.GraphicsBlock
                    subobj = CType(obj, CadLib.UnionBlock).data(i)
                    If TypeOf subobj Is CadLib.PolyLineBlock Then
                        Break.DrawLine(CType(subobj, CadLib.PolyLineBlock).ps(0), CType(subobj, CadLib.PolyLineBlock).ps(1), 0)
                    Else
                        ' Angles are mirrored as 360 minus end and 360 minus start, so an arc from
                        ' 30 to 90 is drawn from 270 to 330; centre and radius come from its
                        ' bounding rectangle.
                        Break.DrawArc(Func.ComponentMath.GetOriginPtByMbr(subobj.DblMbr), Func.ComponentMath.GetRadiusByMbr(subobj.DblMbr), 360 - CType(subobj, CadLib.ArcBlock).EndAng, 360 - CType(subobj, CadLib.ArcBlock).StartAng, 0)
                    End If
                Next
            Else
                ' Other block types are not cut, and the tool stays at step 1.
                Exit Sub
            End If
            If Not lineObjs Is Nothing Then
                Dim i As Integer
                For i = 0 To lineObjs.Length - 1
                    Break.DrawLine(lineObjs(i).Pt1, lineObjs(i).pt2, 0)
                Next
            End If
            If Not ArcObjs Is Nothing Then
                Dim i As Integer
                For i = 0 To ArcObjs.Length - 1
                    Break.DrawArc(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, 0)
                Next
            End If
            CadObj.NewStep()

            ' This must run before SetInitState, which zeroes the Selectfid that CreateDrawBoard
            ' reads.
            CreateDrawBoard()
            SetInitState()
            CadObj.Repaint(1)


        Else
            KeyPress(0)
        End If

    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 0 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing Then
                SetInitState()
                Exit Sub
            End If
            ' Only the first selected fid is used.
            Me.Selectfid = CadObj.SelectFid(0)
            CadObj.ClearSelected(True)
            StepCount = 1
            CadObj.SetTool(CadLib.ToolInfo.TOOL_TRACE, Nothing, True)
            CadObj.SetTipInfo(CadLib.TipType.TIP_ID_PROMPT_MSG, "", "")
        Else
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(CadLib.TipType.TIP_ID_STATUS_BAR, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

            Else
                If CadObj.TraceReal.Length = 1 Then Exit Sub

                CadObj.SetTipInfo(CadLib.TipType.TIP_ID_STATUS_BAR, "", "")
                ' The first arc click takes the last two trace points as the first and second arc
                ' points.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

                    ' The mode returns to lines whether or not a circle can be built.
                    state = 0
                    MouseMoveArc = False
                    Dim Radius As Double, Origin As PointDouble
                    Origin = New PointDouble
                    Dim Sa As Double = 0
                    Dim Ea As Double = 0
                    Radius = 0
                    ' If the three points give no circle, they are dropped and no arc is stored.
                    If Func.ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), Origin, Radius, Sa, Ea) = False Then
                        ps = Nothing
                        Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = Origin
                    ArcObjs(ArcObjs.Length - 1).Radius = Radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = Sa
                    ArcObjs(ArcObjs.Length - 1).EndAngle = Ea
                    ps = Nothing
                End If
            End If

        End If

    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Exit Sub
        If Not lineObjs Is Nothing Then
            Dim i As Integer
            For i = 0 To lineObjs.Length - 1
                Dim Pt1, Pt2 As PointDouble
                Pt1 = CadObj.RealToSrc(lineObjs(i).Pt1)
                Pt2 = CadObj.RealToSrc(lineObjs(i).pt2)
                ComponentMath.DrawLine(Pt1, Pt2, CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            Dim i As Integer
            For i = 0 To ArcObjs.Length - 1
                Dim origin As PointDouble
                origin = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                Dim PtStart As PointDouble
                PtStart = Func.ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                PtStart = CadObj.RealToSrc(PtStart)


                ' The radius is measured again on screen from a converted point on the arc, so the
                ' drawn arc follows the view scale.
                Dim Radius As Double = Func.ComponentMath.CalcDistance(PtStart, origin)
                Dim Sa As Double
                Dim Ea As Double
                Sa = 0
                Ea = 0
                Func.ComponentMath.DrawArc(origin, Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        If state = 1 And MouseMoveArc Then
            Dim origin As PointDouble = New PointDouble
            Dim Radius As Double = 0
            Dim sAngle As Double = 0
            Dim eAngle As Double = 0
            ' The arc preview needs two trace points plus the cursor.
            If CadObj.TraceReal.Length < 3 Then Exit Sub
            If Func.ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), origin, Radius, sAngle, eAngle) = False Then
                Exit Sub
            End If
            Dim BeginPt As PointDouble = New PointDouble
            ' The leftmost point of the circle serves only to convert the radius to screen units.
            BeginPt.X = origin.X - Radius
            BeginPt.Y = origin.Y
            origin = CadObj.RealToSrc(origin)
            BeginPt = CadObj.RealToSrc(BeginPt)
            Radius = Func.ComponentMath.CalcDistance(BeginPt, origin)
            Func.ComponentMath.DrawArc(origin, Radius, sAngle, eAngle, CadObj, False)
        Else
            ' Otherwise a rubber-band line runs from the last trace point to the cursor; p is
            ' already in screen units.
            Dim pf As PointDouble
            Dim pt As New PointDouble(p.X, p.Y)
            pf = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Func.ComponentMath.DrawLine(pf, pt, CadObj, False)

        End If

    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub


    ''' <summary>
    ''' Gathers every object on the TCNO layer and lets CloseClass compute closed regions from them.
    ''' Each region is built with the type taken from the original's rectangle info. If no region is
    ''' found, only the selection is cleared and the original is kept.
    ''' </summary>
    Private Sub CreateDrawBoard()
        Dim fno As Integer = GetRealCNO(BaseComponet.TCNO)
        Dim close1 As Func.CloseClass = Nothing
        Dim BoardParam As Collection()
        Dim fids() As Integer

        close1 = New Func.CloseClass()
        BoardParam = Nothing
        fids = Nothing
        CadObj.GetAllObjs(fno, fids)
        close1.CalParamByfids(CadObj, fno, fids)
        close1.GetAllClose(CadObj, fno, BoardParam)
        If (BoardParam Is Nothing) OrElse (BoardParam.Length = 0) Then
            CadObj.ClearSelected(True)
            Return
        End If
        Dim rect As New CadLib.GraphyRec
        Dim obj_base As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(RealJKKWCNO, Me.Selectfid, rect)
        Dim LayerIndex As Integer = Func.LayParamClass.EditLayParam(CadObj, RealJKKWCNO, Me.Selectfid)
        Dim type As Integer = rect.type

        Dim i As Integer
        For i = 0 To BoardParam.Length - 1
            QGJKKW(BoardParam(i), type, RealJKKWCNO, Selectfid)
        Next i
        ' Deletion comes after the loop, so the original is still readable while the regions are
        ' built.
        Me.Delete(RealJKKWCNO, Selectfid)
        close1 = Nothing
    End Sub
    ''' <summary>
    ''' Sorts one region's boundary blocks into lines and arcs, then places a label from them and
    ''' appends the new object to layer fno.
    ''' </summary>
    Private Sub QGJKKW(ByVal BoardPS As Collection, ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)
        Dim i As Integer
        Dim linearray() As CadLib.PolyLineBlock = Nothing
        Dim arcarray() As CadLib.ArcBlock = Nothing
        Dim blk As CadLib.GraphicsBlock = Nothing
        ' The 1-based collection is read from its second item onwards, each a UserPoint naming a
        ' boundary block by fno and fid.
        For i = 2 To BoardPS.Count
            blk = Me.CadObj.GetObjValue(CType(BoardPS(i), Func.UserPoint).fno, CType(BoardPS(i), Func.UserPoint).fid)
            If TypeOf blk Is CadLib.PolyLineBlock Then
                If linearray Is Nothing Then
                    ReDim linearray(0)
                    linearray(linearray.Length - 1) = CType(blk, CadLib.PolyLineBlock)
                Else
                    ReDim Preserve linearray(linearray.Length)
                    linearray(linearray.Length - 1) = CType(blk, CadLib.PolyLineBlock)
                End If
            Else
                If arcarray Is Nothing Then
                    ReDim arcarray(0)
                Else
                    ReDim Preserve arcarray(arcarray.Length)
                End If
                arcarray(arcarray.Length - 1) = CType(blk, CadLib.ArcBlock)

            End If

        Next
        Dim LabLoc As CadLib.PointDouble = GetLabLoction(linearray, arcarray)
        ApendJKKW(linearray, arcarray, LabLoc, type, fno, fid)
    End Sub
    ''' <summary>
    ''' At step 1, Esc resets, A switches to arc mode and U drops the last two trace points; at step
    ''' 0 any key resets.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If StepCount = 1 Then
            If key = 27 Then
                ResetState()
            ElseIf key = Asc("a") Or key = Asc("A") Then
                state = 1
            ElseIf key = Asc("u") Or key = Asc("U") Then
                If CadObj.TraceReal Is Nothing Then Exit Sub
                ' Undo runs only with more than two points: the new upper bound is the length
                ' minus three, so five points leave three.
                If CadObj.TraceReal.Length > 2 Then
                    Dim trs() As CadLib.PointDouble
                    ' trs keeps the old array, because ReDim without Preserve gives TraceReal a
                    ' fresh one and the kept points are copied back from trs.
                    trs = CadObj.TraceReal

                    ReDim CadObj.TraceReal(trs.Length - 3)
                    Dim i As Integer
                    For i = 0 To trs.Length - 3
                        CadObj.TraceReal(i) = trs(i)
                    Next
                End If
            End If
        Else
            ResetState()
        End If

    End Sub


End Class
