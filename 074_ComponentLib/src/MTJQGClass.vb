' Lets the user cut one selected object on the RealMTCNO layer into several pieces along lines and
' three-point arcs that the user traces. StepCount drives the flow. At step 0 a left click picks
' the object. At step 1 clicks add trace points, which become segments in lineObjs, or arcs in
' ArcObjs after the A key. MouseMove previews everything from these shared arrays. A right click
' sends the object's outline and all cut curves to GirderBreakClass on the TCNO layer. CreateMTJ
' then turns each closed region into a new record and label, and deletes the original.
Imports CadLib
Imports Func
'本类主要实现满堂基的切割生成
Public Class MTJQGClass
    Inherits LayMTJClass
    ''' <summary>
    ''' Cut segments in real coordinates, one per pair of consecutive trace points; grows by one per
    ''' accepted click and is cleared after a cut.
    ''' </summary>
    Private lineObjs() As LineShape = Nothing
    ''' <summary>
    ''' Arcs built from three clicked points, stored as centre, radius and angles.
    ''' </summary>
    Private ArcObjs() As ArcShape = Nothing
    ''' <summary>
    ''' 0 means each click adds a straight segment; 1 is set by the A key and returns to 0 once the
    ''' arc's third point is clicked.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Arc input points: two from the trace when arc mode starts, then a third from the next click.
    ''' </summary>
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Becomes True on the first tracing click, so no preview is drawn before a start point exists.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' True only between an arc's second and third point, while the cursor acts as the third point.
    ''' </summary>
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    ''' <summary>
    ''' Fid of the object to cut on RealMTCNO; 0 means nothing was picked and RightClick falls back
    ''' to the initial state.
    ''' </summary>
    Private Selectfid As Integer = 0
    ''' <summary>
    ''' 0 while picking the object, 1 while tracing cut curves.
    ''' </summary>
    Private StepCount As Integer = 0
    ''' <summary>
    ''' 初始化需要干的事情，如新建图层等
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub
    Private Sub SetInitState()
        ' The selection tool is limited to these two layers, so only foundation objects and their
        ' labels can be picked.
        ReDim CNOArry(1)
        CNOArry(0) = RealMTCNO
        CNOArry(1) = RealMTFCNO
        LayerVisibleClass.SetLayerVisible(Me.CadObj, CNOArry, True)
        CadObj.SetTipInfo(TipType.InputCmd, "请选择满堂基", "")
        CadObj.SetTool(ToolInfo.Selection, CNOArry, True)
        CadObj.SetCursor(CursorType.Select)
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        Selectfid = 0
        StepCount = 0
        MouseMoveFlag = False
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' 键盘数据输入时的响应函数，如输入距离等
    ''' </summary>
    ''' <param name="Value1"></param>
    ''' <param name="Value2"></param>
    ''' <remarks></remarks>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' A segment needs the last two trace points, so a single point adds nothing.
        If CadObj.TraceReal.Length = 1 Then
            Exit Sub
        End If
        If lineObjs Is Nothing Then
            ReDim lineObjs(0)
        Else
            ' Preserving with the current Length as the new upper bound adds one slot, e.g. length
            ' 2 becomes indices 0 to 2.
            ReDim Preserve lineObjs(lineObjs.Length)
        End If
        lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        CadObj.SetTipInfo(TipType.XYCorner, "", "")
        CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
    End Sub

    ''' <summary>
    ''' 右键响应结束
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Outside the tracing step, a right click goes to KeyPress with key 0, which resets the
        ' state.
        If StepCount = 1 Then
            ' With fewer than two trace points there is no cut curve, so this acts like ESC.
            If CadObj.TraceReal.Length < 2 Then
                Me.KeyPress(VirtualKey.ESC)
                Exit Sub
            End If
            If Selectfid = 0 Then
                SetInitState()
                Exit Sub
            End If
            '计算范围内的自动生成满堂基
            '得到整个满堂基的合并对象
            Dim blk As GraphicsBlock = CadObj.GetObjValue(RealMTCNO, Selectfid)
            If blk Is Nothing Then Exit Sub
            Dim GirderBreak As New GirderBreakClass()
            GirderBreak.CadObj = Me.CadObj
            ' Every edge is drawn on the TCNO layer, the same layer CreateMTJ later reads closed
            ' regions from.
            GirderBreak.fno = Me.GetRealCNO(BaseComponet.TCNO)
            If TypeOf blk Is CadLib.PolyLineBlock Then
                ' A polyline with n vertices gives n-1 edges.
                For I = 0 To CType(blk, CadLib.PolyLineBlock).ps.Length - 2
                    GirderBreak.DrawLine(CType(blk, CadLib.PolyLineBlock).ps(I), CType(blk, CadLib.PolyLineBlock).ps(I + 1), 0)
                Next
            ElseIf TypeOf blk Is CadLib.UnionBlock Then
                Dim subblk As CadLib.GraphicsBlock
                ' The Collection is 1-based. Members that are not polylines are treated as
                ' ArcBlock, and for polylines only the first two points are used.
                For I = 1 To CType(blk, CadLib.UnionBlock).data.Count
                    subblk = CType(blk, CadLib.UnionBlock).data(I)
                    If TypeOf subblk Is CadLib.PolyLineBlock Then
                        GirderBreak.DrawLine(CType(subblk, CadLib.PolyLineBlock).ps(0), CType(subblk, CadLib.PolyLineBlock).ps(1), 0)
                    Else
                        ' Centre and radius come from the bounding rectangle. The angles are taken
                        ' as 360 minus each and swapped, e.g. start 30 and end 90 become 270 to
                        ' 330.
                        GirderBreak.DrawArc(ComponentMath.GetOriginPtByMbr(subblk.DblMbr), ComponentMath.GetRadiusByMbr(subblk.DblMbr), 360 - CType(subblk, CadLib.ArcBlock).EndAng, 360 - CType(subblk, CadLib.ArcBlock).StartAng, 0)
                    End If

                Next
            Else
                ' Other block types leave without cutting, and the trace is kept.
                Exit Sub
            End If
            '处理线对象
            If lineObjs IsNot Nothing Then
                For I = 0 To lineObjs.Length - 1
                    GirderBreak.DrawLine(lineObjs(I).Pt1, lineObjs(I).pt2, 0)
                Next
            End If
            If ArcObjs IsNot Nothing Then
                For I = 0 To ArcObjs.Length - 1
                    GirderBreak.DrawArc(ArcObjs(I).OriginPt, ArcObjs(I).Radius, ArcObjs(I).StartAngle, ArcObjs(I).EndAngle, 0)
                Next
            End If
            CadObj.NewStep()
            '创建满堂基
            CreateMTJ()
            ' Clearing the collected curves here means the next cut starts empty.
            lineObjs = Nothing
            ArcObjs = Nothing
            ps = Nothing
            state = 0
            MouseMoveArc = False
            Me.SetInitState()
            CadObj.Repaint(1)
        Else
            Me.KeyPress(0)
        End If
    End Sub
    ''' <summary>
    ''' 左键执行完成后修改状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If StepCount = 0 Then
            ' Only the first selected fid is kept; the selection is then cleared and the tool
            ' switches to tracing.
            CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing Then
                Me.SetInitState()
                Exit Sub
            End If
            Selectfid = CadObj.SelectFid(0)
            CadObj.ClearSelected(True)
            StepCount = 1
            CadObj.SetTool(ToolInfo.TraceLine, Nothing, True)
            CadObj.SetTipInfo(TipType.FirstPoint, "", "")
        Else
            MouseMoveFlag = True
            If state = 0 Then     '直线
                CadObj.SetTipInfo(TipType.XYCorner, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' The first tracing click only fixes the start point.
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                If CadObj.TraceReal.Length = 1 Then
                    Exit Sub
                End If
                CadObj.SetTipInfo(TipType.XYCorner, "", "")
                ' On the first click in arc mode, the last two trace points become the arc's start
                ' and middle; the next click gives its end.
                If ps Is Nothing Then
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    '圆弧的输入
                    state = 0
                    MouseMoveArc = False
                    Dim OriginPt As PointDouble = New PointDouble
                    Dim Radius As Double = 0
                    Dim StartAngle As Double = 0
                    Dim EndAngle As Double = 0
                    ' If no circle is found through the three points, nothing is stored.
                    If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), OriginPt, Radius, StartAngle, EndAngle) = False Then
                        ps = Nothing : Exit Sub
                    End If
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = OriginPt
                    ArcObjs(ArcObjs.Length - 1).Radius = Radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = StartAngle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = EndAngle
                    ps = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 鼠标移动时绘制已输入的切割线、圆弧及当前的橡皮线
    ''' </summary>
    ''' <param name="p">当前鼠标的屏幕坐标</param>
    ''' <remarks></remarks>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MouseMoveFlag = False Then
            Exit Sub
        End If
        ' Stored curves are kept in real coordinates and converted to screen coordinates on each
        ' redraw.
        If lineObjs IsNot Nothing Then
            For I = 0 To lineObjs.Length - 1
                Dim pt1, pt2 As PointDouble
                pt1 = CadObj.RealToSrc(lineObjs(I).Pt1)
                pt2 = CadObj.RealToSrc(lineObjs(I).pt2)
                ComponentMath.DrawLine(pt1, pt2, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For I = 0 To ArcObjs.Length - 1
                Dim OriginPt As PointDouble
                OriginPt = CadObj.RealToSrc(ArcObjs(I).OriginPt)
                Dim StartPt As PointDouble
                ' The screen radius is the screen distance from the converted centre to the
                ' converted point at the start angle.
                StartPt = ComponentMath.GetExtendPt(ArcObjs(I).OriginPt, ArcObjs(I).StartAngle, ArcObjs(I).Radius)
                StartPt = CadObj.RealToSrc(StartPt)
                Dim Radius, StartAngle, EndAngle As Double
                Radius = ComponentMath.CalcDistance(StartPt, OriginPt)
                StartAngle = 0
                EndAngle = 0
                ComponentMath.DrawArc(OriginPt, Radius, ArcObjs(I).StartAngle, ArcObjs(I).EndAngle, CadObj, False)
            Next
        End If
        ' The arc preview passes through the last two trace points and the cursor, so it needs at
        ' least three trace points.
        If state = 1 And MouseMoveArc = True Then '画圆弧
            Dim OriginPt As PointDouble = New PointDouble
            Dim Radius As Double = 0
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            Dim StartPt As PointDouble
            If CadObj.TraceReal.Length < 3 Then
                Exit Sub
            End If
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), OriginPt, Radius, StartAngle, EndAngle) = False Then
                Exit Sub
            End If
            ' The screen radius is measured through the point one radius left of the centre,
            ' converted like the centre.
            StartPt = New PointDouble
            StartPt.X = OriginPt.X - Radius
            StartPt.Y = OriginPt.Y
            OriginPt = CadObj.RealToSrc(OriginPt)
            StartPt = CadObj.RealToSrc(StartPt)
            Radius = ComponentMath.CalcDistance(StartPt, OriginPt)
            ComponentMath.DrawArc(OriginPt, Radius, StartAngle, EndAngle, CadObj, False)
        Else
            ' In line mode, the rubber line runs from the last trace point to the cursor.
            Dim pt1, pt2 As PointDouble
            pt1 = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            pt2 = New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(pt1, pt2, CadObj, False)
        End If
    End Sub
    ''' <summary>
    ''' 离开时清除临时绘制并恢复状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Private Sub CreateMTJ()
        '先求出满堂基范围内的内的封闭区域
        Dim cno As Integer = GetRealCNO(BaseComponet.TCNO)
        Dim CloseObj As New CloseClass
        '合并对象
        Dim CloseObjs() As Collection = Nothing
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(cno, fids)
        ' Parameters are computed from every object on the layer before the closed regions are
        ' collected, one Collection per region.
        CloseObj.CalParamByfids(CadObj, cno, fids)
        CloseObj.GetAllClose(CadObj, cno, CloseObjs)
        If CloseObjs Is Nothing OrElse CloseObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        Dim MTJRecord As New GraphyRec
        ' Each new piece keeps the type of the original record.
        CadObj.GetRecByfid(RealMTCNO, Selectfid, MTJRecord)
        '处理每一个区域
        For I = 0 To CloseObjs.Length - 1
            QGMTJ(CloseObjs(I), MTJRecord.type)
        Next
        ' The original is deleted only after all pieces are created.
        MyBase.Delete(RealMTCNO, Selectfid)
        CloseObj = Nothing
    End Sub

    Private Sub QGMTJ(ByVal BoardPS As Microsoft.VisualBasic.Collection, ByVal type As Integer)
        Dim PolyBlock() As CadLib.PolyLineBlock = Nothing
        Dim ArcBlock() As CadLib.ArcBlock = Nothing
        Dim obj As CadLib.GraphicsBlock = Nothing
        Dim status As Integer
        Dim Fillrec As CadLib.GraphyRec
        Dim penCode As Integer


        ' Items are read from index 2 on; each is a UserPoint naming an object by fno and fid.
        ' Objects that are not polylines are stored as arcs.
        For J = 2 To BoardPS.Count
            obj = CadObj.GetObjValue(CType(BoardPS(J), UserPoint).fno, CType(BoardPS(J), UserPoint).fid)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                If PolyBlock Is Nothing Then
                    ReDim PolyBlock(0)
                    PolyBlock(PolyBlock.Length - 1) = obj
                Else
                    ReDim Preserve PolyBlock(PolyBlock.Length)
                    PolyBlock(PolyBlock.Length - 1) = obj
                End If
            Else
                If ArcBlock Is Nothing Then
                    ReDim ArcBlock(0)
                Else
                    ReDim Preserve ArcBlock(ArcBlock.Length)
                End If
                ArcBlock(ArcBlock.Length - 1) = obj
            End If
        Next
        ' A region with no edge objects creates no record.
        If PolyBlock Is Nothing AndAlso ArcBlock Is Nothing Then
            Exit Sub
        End If
        '画填充边界
        '得到图层    
        status = LayParamClass.ApendLayParam()
        Fillrec = New CadLib.GraphyRec
        ' Each piece gets a new fid and the status returned by ApendLayParam, while its caption
        ' and pen come from the inherited type.
        Fillrec.fid = ProjFid.NextVal
        Fillrec.status = status
        Fillrec.type = type
        Fillrec.caption = DBOperationClass.GetNameByType(Fillrec.type)
        penCode = DBOperationClass.GetLayPenCode(Fillrec.type)
        ' All polylines and arcs of the region are written as one union record on RealMTCNO.
        AddUnion(RealMTCNO, Fillrec, CadObj, PolyBlock, ArcBlock, penCode, 0)
        '处理标注
        Dim pt As PointDouble = GetLabLoction(PolyBlock, ArcBlock)
        AddFont(RealMTFCNO, Fillrec, CadObj, pt, pt, penCode)

    End Sub
    ''' <summary>
    ''' 如果要由多个步骤来完成一个构件，则在这里实现键盘的响应
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Keys only act while tracing; in any other step they reset the state.
        If StepCount = 1 Then
            If key = VirtualKey.ESC Then           '取消
                Me.ResetState()
                Exit Sub
            End If
            If key = Asc("a"c) Or key = Asc("A"c) Then '画圆弧
                state = 1
                Exit Sub
            End If
            ' U undoes one tracing click by dropping the last two trace points, e.g. five points
            ' become indices 0 to 2. It does nothing unless there are more than two points.
            If key = Asc("u"c) Or key = Asc("U"c) Then '取消上一步
                If CadObj.TraceReal Is Nothing Then
                    Exit Sub
                End If
                If CadObj.TraceReal.Length > 2 Then
                    Dim pt() As PointDouble
                    pt = CadObj.TraceReal
                    ReDim CadObj.TraceReal(pt.Length - 3)
                    For J = 0 To pt.Length - 3
                        CadObj.TraceReal(J) = pt(J)
                    Next
                End If
                Exit Sub
            End If
        Else
            Me.ResetState()
        End If

    End Sub
End Class
