''' <summary>
''' Cuts a chosen board into new boards along a path the user draws over it, made of straight
''' segments and three-point arcs. Cutting takes two steps, kept in StepCount. A left click picks a
''' board from the board layer and switches to the polyline tool. Later clicks add segments to
''' lineObjs, or, after the A key, gather three trace points in ps and fit an arc into ArcObjs,
''' while MouseMove redraws the stored path and a rubber-band preview. A right click draws the board
''' outline and the cut path through Func.GirderBreakClass, builds one board per closed region,
''' deletes the source board and resets through SetInitState.
''' </summary>
Public Class BoardQGClass
    Inherits BoardClass
    ''' <summary>
    ''' Segments of the cut path in real coordinates, added one per click in line mode and removed
    ''' by the U key.
    ''' </summary>
    Dim lineObjs() As LineShape = Nothing '保存直线
    ''' <summary>
    ''' Arcs of the cut path in real coordinates, each fitted from three clicked points.
    ''' </summary>
    Dim ArcObjs() As ArcShape = Nothing  '保存弧
    Dim state As Integer = 0       '0 直线   1 弧  
    ''' <summary>
    ''' Holds the two points that open an arc, then a third; it is reset to Nothing after every fit.
    ''' </summary>
    Dim ps() As CadLib.PointDouble = Nothing  '画弧 中转
    ''' <summary>
    ''' Set by the first click in cut mode; until then MouseMove draws nothing.
    ''' </summary>
    Dim MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True once the first two arc points are stored, so MouseMove previews an arc instead of a
    ''' line.
    ''' </summary>
    Dim MouseMoveArc As Boolean = False     '绘制弧  取值
    Dim Msg As String = ""
    ''' <summary>
    ''' Fid of the board picked in step 0 on RealPBCNO; 0 means no board is picked.
    ''' </summary>
    Dim Selectfid As Integer = 0
    Dim StepCount As Integer = 0 '0  选择切割板面 1 进入切割模式    
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub
    Private Sub SetInitState()
        ' Only the two board layers go into CNOArry, which is passed to the visibility call and to
        ' SetTool.
        ReDim Me.CNOArry(1)
        Me.CNOArry(0) = Me.RealPBCNO
        Me.CNOArry(1) = Me.RealPBFCNO
        Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.CNOArry, True)
        Me.CadObj.SetTipInfo(CadLib.TipType.HelpTip, "请选择板", "")
        Me.CadObj.SetTool(CadLib.ToolInfo.None, Me.CNOArry, True)
        Me.CadObj.SetCursor(CadLib.CursorType.Crossing)
        Me.CadObj.ClearSelected(True)
        ' Clears the whole drawn path and the picked board, so the next left click is a board pick
        ' again.
        DeleteTempDrawing()
        ArcObjs = Nothing
        lineObjs = Nothing
        Selectfid = 0
        StepCount = 0
        MouseMoveFlag = False
        state = 0 : MouseMoveArc = False
        Me.CadObj.Repaint(1)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Me.CadObj.TraceReal.Length = 1 Then Exit Sub
        '保存起点
        '--------------------------
        If lineObjs Is Nothing Then
            ReDim lineObjs(0)
        Else
            ' Grows the array by one: ReDim Preserve to upper bound Length turns 2 elements into
            ' 3.
            ReDim Preserve lineObjs(lineObjs.Length)
        End If
        ' Each typed point closes a segment from the previous trace point to it, the same as a
        ' click in line mode.
        lineObjs(lineObjs.Length - 1).Pt1 = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 1)
        Me.CadObj.SetTipInfo(CadLib.TipType.valueTip, "", "")
        Me.CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 1 Then
            ' With fewer than two trace points there is no path, so the right click acts like
            ' Escape.
            If Me.CadObj.TraceReal.Length < 2 Then
                KeyPress(27)
                Exit Sub
            End If
            If Selectfid = 0 Then
                SetInitState()
                Exit Sub
            End If
            Dim change As Func.GirderBreakClass
            Dim obj As CadLib.GraphicsBlock
            obj = Me.CadObj.GetObjValue(Me.RealPBCNO, Selectfid)
            If obj Is Nothing Then Exit Sub
            change = New Func.GirderBreakClass
            change.CadObj = Me.CadObj
            ' The outline and cut lines all go to the layer from GetRealCNO(TCNO), where
            ' CreateDrawBoard later looks for closed regions.
            change.fno = Me.GetRealCNO(TCNO)
            If TypeOf obj Is CadLib.PolyLineBlock Then  '直线
                ' Each pair of neighbouring vertices gives one line: a 5-vertex outline gives 4
                ' lines.
                For i As Integer = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 2
                    change.DrawLine(CType(obj, CadLib.PolyLineBlock).ps(i), CType(obj, CadLib.PolyLineBlock).ps(i + 1), 0)
                Next
            ElseIf TypeOf obj Is CadLib.UnionBlock Then
                ' data is a 1-based collection. A polyline part adds only its first segment, and
                ' every other part is read as an ArcBlock.
                For i As Integer = 1 To CType(obj, CadLib.UnionBlock).data.Count
                    Dim o As CadLib.GraphicsBlock = CType(obj, CadLib.UnionBlock).data(i)
                    If TypeOf o Is CadLib.PolyLineBlock Then
                        change.DrawLine(CType(o, CadLib.PolyLineBlock).ps(0), CType(o, CadLib.PolyLineBlock).ps(1), 0)
                    Else
                        ' The angles are subtracted from 360 and swapped, so a stored arc from 30
                        ' to 90 is drawn from 270 to 330.
                        change.DrawArc(Func.ComponentMath.GetOriginPtByMbr(o.DblMbr), Func.ComponentMath.GetRadiusByMbr(o.DblMbr), 360 - CType(o, CadLib.ArcBlock).EndAng, 360 - CType(o, CadLib.ArcBlock).StartAng, 0)

                    End If
                Next
            Else
                ' Any other block type ends the cut with nothing drawn and the current state kept.
                Exit Sub
            End If
            If Not lineObjs Is Nothing Then
                For i As Integer = 0 To lineObjs.Length - 1
                    change.DrawLine(lineObjs(i).Pt1, lineObjs(i).pt2, 0)
                Next
            End If
            If Not ArcObjs Is Nothing Then
                For i As Integer = 0 To ArcObjs.Length - 1
                    change.DrawArc(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, 0)
                Next
            End If
            Me.CadObj.NewStep()
            ' CreateDrawBoard reads Selectfid, so it must run before SetInitState sets Selectfid
            ' back to 0.
            CreateDrawBoard()
            SetInitState()
            Me.CadObj.Repaint(1)
        Else
            ' Outside cut mode a right click goes through KeyPress, which resets the tool.
            Me.KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 0 Then  '第一步  选择对象
            Me.CadObj.GetSelectedObj()
            If Me.CadObj.SelectFid Is Nothing Then Me.SetInitState() : Exit Sub
            ' Only the first selected fid is used, even when several objects are selected.
            Selectfid = Me.CadObj.SelectFid(0)
            Me.CadObj.ClearSelected()
            StepCount = 1
            Me.CadObj.SetTool(CadLib.ToolInfo.PLineTool, Nothing)
            Me.CadObj.SetTipInfo(CadLib.TipType.Point, "", "")
        Else
            MouseMoveFlag = True
            If state = 0 Then
                Me.CadObj.SetTipInfo(CadLib.TipType.valueTip, "", "")
                Me.CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' A one-point trace is just the start point, so no segment is stored yet.
                If Me.CadObj.TraceReal.Length = 1 Then Exit Sub
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 1)
            Else
                If Me.CadObj.TraceReal.Length = 1 Then Exit Sub
                Me.CadObj.SetTipInfo(CadLib.TipType.valueTip, "", "")
                ' The first click after A stores the previous trace point and this one. For
                ' example, with the trace ending at P1, A then P2 gives ps = P1, P2, and a click
                ' at P3 fits the arc through P1, P2 and P3.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 2)
                    ps(1) = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 1)
                    ' Arc mode ends before the circle check, so a failed fit still returns to line
                    ' mode. ps is cleared after every fit, whether it succeeds or fails.
                    state = 0
                    MouseMoveArc = False
                    Dim radius, startangle, endangle As Double
                    Dim origin As New CadLib.PointDouble
                    radius = 0
                    startangle = 0
                    endangle = 0
                    ' If no circle is found, the three points are dropped and no arc is added.
                    If Not Func.ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), origin, radius, startangle, endangle) Then ps = Nothing : Exit Sub
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = origin
                    ArcObjs(ArcObjs.Length - 1).Radius = radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = startangle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = endangle
                    ps = Nothing
                End If
            End If
        End If
        

    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then Exit Sub '处理动态效果速度慢
        Dim i As Integer
        Dim pt0, pt1 As CadLib.PointDouble
        Dim r As Double
        ' Stored geometry is in real coordinates and is converted to screen points for every
        ' redraw.
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                pt0 = CadObj.RealToSrc(lineObjs(i).Pt1)
                pt1 = CadObj.RealToSrc(lineObjs(i).pt2)
                Func.ComponentMath.DrawLine(pt0, pt1, Me.CadObj, False)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i = 0 To ArcObjs.Length - 1
                pt0 = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius is the distance between the screen origin and the screen image
                ' of the arc's start point, so it follows the current view scale.
                pt1 = Func.ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                pt1 = Me.CadObj.RealToSrc(pt1)
                r = Func.ComponentMath.CalcDistance(pt1, pt0)
                Dim a, b As Double
                a = 0
                b = 0
                Func.ComponentMath.DrawArc(pt0, r, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, Me.CadObj, False)
            Next
        End If
        ' The preview arc goes through the last two clicked points and the cursor. After a move
        ' the trace ends with the cursor point, which is why it reads from Length - 3 and needs at
        ' least three points.
        If state = 1 And MouseMoveArc = True Then
            Dim origin As New CadLib.PointDouble
            Dim radius, startangle, endangle As Double
            origin = New CadLib.PointDouble
            radius = 0
            startangle = 0
            endangle = 0
            Dim deltX As Double = 0
            If Me.CadObj.TraceReal.Length < 3 Then Exit Sub
            If Not Func.ComponentMath.ThreeEnsureCircle(Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 3), Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 2), Me.CadObj.SrcToReal(p), origin, radius, startangle, endangle) Then Exit Sub
            Dim d As CadLib.PointDouble
            d = New CadLib.PointDouble
            ' A point one radius left of the origin is mapped to the screen to convert the radius
            ' to screen units.
            d.X = origin.X - radius
            d.Y = origin.Y
            origin = Me.CadObj.RealToSrc(origin)
            d = Me.CadObj.RealToSrc(d)
            radius = Func.ComponentMath.CalcDistance(d, origin)
            Func.ComponentMath.DrawArc(origin, radius, startangle, endangle, Me.CadObj, False)
        Else
            Dim pt2 As CadLib.PointDouble
            ' Rubber-band line from the last trace point to the cursor; p is already in screen
            ' coordinates.
            pt0 = CadObj.RealToSrc(Me.CadObj.TraceReal(Me.CadObj.TraceReal.Length - 1))
            pt2 = New CadLib.PointDouble(p.X, p.Y)
            Func.ComponentMath.DrawLine(pt0, pt2, Me.CadObj, False)
        End If

    End Sub
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        Me.CadObj.Repaint(1)
    End Sub
    Private Sub CreateDrawBoard()
        Dim frame As Func.CloseClass
        Dim BoardPS() As Collection = Nothing
        Dim parentfids() As Integer = Nothing
        Dim tcno As Integer = Me.GetRealCNO(BaseComponet.TCNO)
        frame = New Func.CloseClass
        '获取所有封闭区域
        '----------------------------
        Me.CadObj.GetAllObjs(tcno, parentfids)
        frame.CalParamByfids(Me.CadObj, tcno, parentfids)
        frame.GetAllClose(Me.CadObj, tcno, BoardPS)
        ' With no closed region, no board is made and the source board is kept.
        If BoardPS Is Nothing OrElse BoardPS.Length = 0 Then Me.CadObj.ClearSelected() : Exit Sub
        Dim rec1 As New CadLib.GraphyRec
        Dim obj1 As CadLib.GraphicsBlock
        Dim boardType As Integer
        ' rec1 is filled by this call, and its type is given to every new board.
        obj1 = CadObj.GetObjValue(Me.RealPBCNO, Me.Selectfid, rec1)
        boardType = Func.LayParamClass.EditLayParam(Me.CadObj, Me.RealPBCNO, Me.Selectfid)
        ' One new board for each closed region.
        For i As Integer = 0 To BoardPS.Length - 1
            '创建板片
            '----------------------------
            Me.QGBoard(BoardPS(i), rec1.type, Me.RealPBCNO, Me.Selectfid)
        Next
        '删除原料
        '------------------
        Me.Delete(Me.RealPBCNO, Me.Selectfid)
        frame = Nothing
    End Sub
    Private Sub QGBoard(ByVal BoardPS As Collection, ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)
        Dim plines() As CadLib.PolyLineBlock = Nothing
        Dim Arcs() As CadLib.ArcBlock = Nothing
        Dim obj As CadLib.GraphicsBlock = Nothing
        ' Collections are 1-based and the first item is skipped. Each other item is a
        ' Func.UserPoint naming an object by fno and fid.
        For i As Integer = 2 To BoardPS.Count
            ' Any object that is not a polyline is read as an ArcBlock.
            obj = Me.CadObj.GetObjValue(CType(BoardPS(i), Func.UserPoint).fno, CType(BoardPS(i), Func.UserPoint).fid)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                If plines Is Nothing Then
                    ReDim plines(0)
                    plines(plines.Length - 1) = CType(obj, CadLib.PolyLineBlock)
                Else
                    ReDim Preserve plines(plines.Length)
                    plines(plines.Length - 1) = CType(obj, CadLib.PolyLineBlock)
                End If
            Else
                If Arcs Is Nothing Then
                    ReDim Arcs(0)
                Else
                    ReDim Preserve Arcs(Arcs.Length)
                End If
                Arcs(Arcs.Length - 1) = CType(obj, CadLib.ArcBlock)
            End If
        Next
        Dim locationPt As CadLib.PointDouble
        ' The label position is worked out from the pieces of the region before the board is
        ' added.
        locationPt = Me.GetLabLoction(plines, Arcs)
        Me.ApendBoard(plines, Arcs, locationPt, type, fno, fid)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If StepCount = 1 Then
            If key = 27 Then '退出
                ResetState()
                Exit Sub
            ElseIf key = 97 Or key = 65 Then  '弧 A
                state = 1
                Exit Sub
            ElseIf key = 117 Or key = 85 Then '撤消上一步 U
                If Me.CadObj.TraceReal Is Nothing Then Exit Sub
                If Me.CadObj.TraceReal.Length > 2 Then '去掉最后一个点
                    Dim pts() As CadLib.PointDouble
                    pts = Me.CadObj.TraceReal
                    ' After a mouse move the trace ends with the cursor point, so the last click and
                    ' the cursor point are dropped, with the segment that ended at that click.
                    ReDim Me.CadObj.TraceReal(pts.Length - 3)
                    For i As Integer = 0 To pts.Length - 3
                        Me.CadObj.TraceReal(i) = pts(i)
                    Next
                    If Not lineObjs Is Nothing Then
                        ' The last segment is removed only if it ended at one of the dropped
                        ' points. Dropping an arc point leaves lineObjs as it is, and ArcObjs is
                        ' never changed here.
                        If Func.ComponentMath.IsSamePoint(lineObjs(lineObjs.Length - 1).pt2, pts(pts.Length - 2)) OrElse Func.ComponentMath.IsSamePoint(lineObjs(lineObjs.Length - 1).pt2, pts(pts.Length - 1)) Then
                            If lineObjs.Length = 1 Then
                                lineObjs = Nothing
                            Else
                                ReDim Preserve lineObjs(lineObjs.Length - 2)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' Outside cut mode any key resets the tool.
            Me.ResetState()
        End If    

    End Sub

End Class
