' Places exterior-wall waterproofing objects on the drawing in one of three modes, chosen by the
' shared Style field once the dialog closes with OK. The modes are automatic generation from
' closed wall areas, picking existing wall edge lines, and drawing lines and arcs by hand. Init
' branches on Style, and the overridden CAD event handlers (LeftClick, RightClick, MouseMove,
' TextEnter, KeyPress) then drive the picking and drawing modes. In draw mode, clicks collect
' segments in lineObjs and arcs in ArcObjs, MouseMove previews them, and a right click turns them
' into records before SetDrawInitState clears them. Each placed object gets a new fid and a pen
' code looked up from its type, and puts a label leader in RealBWLabCNO, the shape in RealBWCNO
' and text in RealBWFCNO.
Imports CadLib
Imports Func
Public Class LayOutWallFSClass
    Inherits BaoWenClass
    ''' <summary>
    ''' Shared, so every instance reads the same mode. Each handler branches on it, and a value
    ''' outside 1–3 only reaches the reset paths in RightClick and KeyPress.
    ''' </summary>
    Public Shared Style As Integer = 0 '1:自动    2:点取立面线   3:绘制
    '墙体边线
    Private lineObjs() As LineShape = Nothing
    ''' <summary>
    ''' Arcs collected in draw mode, each fitted through three clicked points.
    ''' </summary>
    Private ArcObjs() As ArcShape = Nothing
    '状态
    Private state As Integer = 0
    ''' <summary>
    ''' Holds the first two arc points after the first arc click and the third after the second. It
    ''' is Nothing between arcs.
    ''' </summary>
    Private ps() As PointDouble = Nothing  '记录鼠标点
    ''' <summary>
    ''' Set on the first click or typed point in draw mode. Until then MouseMove draws nothing.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False   '鼠标移动是否有效
    Private MouseMoveArc As Boolean = False  '鼠标移动是否是画弧线
    Private Msg As String = ""
    ''' <summary>
    ''' Needs a current component row; without one, or if the dialog is cancelled, KeyPress(0)
    ''' resets the tool. Every mode shows the waterproofing pen code and the code after it (e.g.
    ''' code 40 shows 40 and 41), the same pair IsLineCoincide tests.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("墙体保温")
        If OutWallFSDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If

        Select Case Style
            Case 1  '自动
                Dim lays(1) As Integer
                lays(0) = DBOperationClass.GetLayPenCode("外墙防水")
                lays(1) = lays(0) + 1
                SetVisible(lays) '设置圈，线可见
                CadObj.Repaint(1)
                Dim marquee As New MarqueeProgressClass
                marquee.StartProgress("正在生成外墙防水...")
                ' Finally ends the progress display even if generation throws.
                Try
                    CreateOutWallFS()
                Finally
                    marquee.EndProgress()
                End Try
                marquee.EndProgress()
                ' Restores visibility of the current floor's layers after generation.
                SetCurFloorLayerVisible() '设置不可见层可见
                CadObj.Repaint(1)
            Case 2  '选线法
                Dim lays(1) As Integer
                lays(0) = DBOperationClass.GetLayPenCode("外墙防水")
                lays(1) = lays(0) + 1
                SetVisible(lays) '设置圈，线可见
                CadObj.Repaint(1)
                SetLayInitState()
            Case 3  '绘制
                Dim lays(1) As Integer
                lays(0) = DBOperationClass.GetLayPenCode("外墙防水")
                lays(1) = lays(0) + 1
                SetVisible(lays) '设置圈，线可见
                CadObj.Repaint(1)
                SetDrawInitState()
        End Select

    End Sub

    ''' <summary>
    ''' In pick mode one click lays waterproofing on one wall edge. In draw mode the click adds a
    ''' segment or an arc point, depending on state.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 2 Then
            CadObj.GetSelectedObj()
            ' Only the first selected object is used. IsOutWall decides whether its record is
            ' eligible.
            If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 AndAlso IsOutWall(CadObj.SelectFno(0), CadObj.SelectFid(0)) Then
                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                ' The overlap test runs before CadObj.NewStep, so a rejected pick returns to
                ' selection without starting a new step.
                If IsLineCoincide(obj) Then
                    MsgBox("外墙防水重合！")
                    SetLayInitState()
                    Exit Sub
                End If
                CadObj.NewStep()
                Dim _obj As CadLib.GraphicsBlock = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                If _obj Is Nothing Then Exit Sub
                LayOutWall(CadObj.SelectFno(0), CadObj.SelectFid(0), _obj, GetCurType())
            End If
            SetLayInitState()
            CadObj.Repaint(1)
        ElseIf Style = 3 Then
            MouseMoveFlag = True
            If state = 0 Then
                CadObj.SetTipInfo(CadLib.TipType.tipSpecial, "", "")
                CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                ' A single traced point has no segment yet. With traced points P0, P1, P2, the
                ' third click stores P1–P2, the last two entries.
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            Else
                ' Arc state: the first click keeps the previous vertex and the new point; the
                ' second supplies the third point.
                If CadObj.TraceReal.Length = 1 Then Exit Sub
                CadObj.SetTipInfo(CadLib.TipType.tipSpecial, "", "")
                If ps Is Nothing Then  '记录鼠标点
                    ReDim ps(1)
                    ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                    ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    ' Switches MouseMove to the three-point arc preview.
                    MouseMoveArc = True
                Else
                    ReDim Preserve ps(2)
                    ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                    ' state is reset before the fit, so even a failed fit returns to line input
                    ' with ps discarded.
                    state = 0
                    MouseMoveArc = False
                    Dim _ori As PointDouble = Nothing
                    Dim _radius As Double = 0.0
                    Dim _startAngle As Double = 0.0
                    Dim _endAngle As Double = 0.0
                    ' ThreeEnsureCircle gives the centre, radius and start and end angles of the
                    ' circle through the three points. When it returns False, no arc is stored.
                    If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), _ori, _radius, _startAngle, _endAngle) = False Then ps = Nothing : Exit Sub
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1).OriginPt = _ori
                    ArcObjs(ArcObjs.Length - 1).Radius = _radius
                    ArcObjs(ArcObjs.Length - 1).StartAngle = _startAngle
                    ArcObjs(ArcObjs.Length - 1).EndAngle = _endAngle

                    ps = Nothing
                End If
            End If
        End If
    End Sub
    '判断是否外墙
    Private Function IsOutWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        ' Rejects only type 0, type -1, the railing class "栏杆" and an empty class name; every
        ' other class counts as eligible.
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByFid(fno, fid, rec)
        If rec.type = 0 Then
            Return False
        End If
        If rec.type = -1 Then
            Return False
        End If
        Dim classname As String = DBOperationClass.GetClassName(rec.type)
        If classname = "栏杆" Or classname = "" Then
            Return False
        End If
        Return True
    End Function
    '布置外墙防水
    Public Sub LayOutWall(ByVal Fno As Integer, ByVal Fid As Integer, ByVal graphy As CadLib.GraphicsBlock, ByVal type As Integer)
        ' Builds a new record for the picked shape. A polyline and any other shape (arcs) use
        ' different label-point routines, but both fill IntWallLabPs, which AddLines then uses as
        ' the leader.
        Dim status As Integer = LayParamClass.ApendLayParam
        Dim grec As New GraphyRec
        grec.fid = ProjFid.NextVal()
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        Dim _PenCode As Integer = DBOperationClass.GetLayPenCode(grec.type)
        If TypeOf graphy Is CadLib.PolyLineBlock Then
            GetLineWallLabPs(Fid, graphy) '获取线墙标注点
            AddLines(RealBWLabCNO, grec, CadObj, IntWallLabPs, _PenCode, 0)
            ' The pen code is written onto the shape itself, so IsLineCoincide can later recognise
            ' it by pen.
            graphy.PenCode = _PenCode
            Me.AddGraphy(graphy, RealBWCNO, grec)
        Else
            GetArcWallLabPs(Fid, graphy) '获取弧墙标注点
            AddLines(RealBWLabCNO, grec, CadObj, IntWallLabPs, _PenCode, 0)
            graphy.PenCode = _PenCode
            Me.AddGraphy(graphy, RealBWCNO, grec)
        End If

        '文字标注
        Dim _pts(1) As PointDouble
        ' Text runs from IntWallLabPs(1) to a point from GetExtendPt with length 400. The angle is
        ' taken from the midpoint of points 1 and 2 to point 0; e.g. (0,0) and (100,0) give
        ' midpoint (50,0).
        _pts(0) = IntWallLabPs(1)
        _pts(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400.0)

        Dim angle As Integer = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2.0, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2.0}, IntWallLabPs(0))
        AddPosFont(RealBWFCNO, grec, CadObj, _pts(0), _pts(1), angle, _PenCode)
    End Sub

    ''' <summary>
    ''' Pick mode resets on a right click. Draw mode commits the collected shapes, or ends with
    ''' Escape (27) when no more than one point has been traced.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Style = 2 Then
            KeyPress(0)
        ElseIf Style = 3 Then
            If CadObj.TraceReal.Length <= 1 Then
                KeyPress(27)
                Exit Sub
            End If
            ' One step covers every segment and arc committed by this right click.
            CadObj.NewStep()
            DrawOutWall(GetCurType())
            ' Clears the collected shapes and trace, so the next run of clicks starts empty.
            SetDrawInitState()
            CadObj.Repaint(1)
        Else
            KeyPress(27)
        End If
    End Sub
    '绘制外墙
    Private Sub DrawOutWall(ByVal type As Integer)
        ' Each segment and each arc becomes its own object with its own fid.
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                DrawLineOutWallDeco(lineObjs(i).Pt1, lineObjs(i).pt2, type)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                DrawArcOutWallDeco(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, type)
            Next

        End If
    End Sub
    '生成直墙
    Private Sub DrawLineOutWallDeco(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam
        Dim _rec As New GraphyRec
        _rec.fid = ProjFid.NextVal()
        _rec.type = type
        _rec.status = status
        _rec.caption = DBOperationClass.GetNameByType(type)
        Dim _PenCode As Integer = DBOperationClass.GetLayPenCode(type)
        ' Label points are computed first because AddLines reads IntWallLabPs.
        GetLineWallLabPs(pt1, pt2)
        AddLines(RealBWLabCNO, _rec, CadObj, IntWallLabPs, _PenCode, 0)
        AddLine(RealBWCNO, _rec, pt1, pt2, _PenCode)
        AddFont(RealBWFCNO, _rec, CadObj, pt1, pt2, _PenCode)
    End Sub
    '生成弧墙
    Private Sub DrawArcOutWallDeco(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal type As Integer)
        Dim status As Integer = LayParamClass.ApendLayParam
        Dim _Rec As New GraphyRec
        _Rec.fid = ProjFid.NextVal()
        _Rec.type = type
        _Rec.status = status
        _Rec.caption = DBOperationClass.GetNameByType(type)
        Dim _PenCode As Integer = DBOperationClass.GetLayPenCode(type)
        ' Fills IntWallLabPs from the arc geometry before the leader is added.
        GetArcWallLabPs(ori, r, sAng, eAng)
        AddArc(RealBWCNO, _Rec, CadObj, ori, r, sAng, eAng, _PenCode)
        AddLines(RealBWLabCNO, _Rec, CadObj, IntWallLabPs, _PenCode, 0)
        AddArcFont(RealBWFCNO, _Rec, CadObj, ori, r, sAng, eAng, 0, _PenCode)
    End Sub
    '鼠标移动
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' Preview is drawn in screen coordinates: collected segments and arcs first, then the
        ' rubber-band line or arc to the cursor.
        If Not MouseMoveFlag Then Exit Sub
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                Dim ps As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim pe As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)
                Func.ComponentMath.DrawLine(ps, pe, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                Dim ori As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' RealToSrc maps points, not lengths, so the screen radius is measured from the
                ' screen centre to a mapped point on the arc. The angles are used unchanged.
                Dim pt As PointDouble = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                pt = CadObj.RealToSrc(pt)
                Dim rr As Double = ComponentMath.CalcDistance(pt, ori)
                Dim radius As Double = 0.0
                Dim startAngle As Double = 0.0
                Func.ComponentMath.DrawArc(ori, rr, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        ' The arc preview is active only after the first arc click, fitting through the last two
        ' traced points and the cursor.
        If state = 1 And MouseMoveArc Then
            Dim ori As PointDouble = Nothing
            Dim radius As Double = 0.0
            Dim sAng As Double = 0.0
            Dim eAng As Double = 0.0
            ' With two traced points there is no third-from-last entry to index, so the preview
            ' waits.
            If CadObj.TraceReal.Length = 2 Then Exit Sub '给第二个点后不能移动
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), ori, radius, sAng, eAng) = False Then Exit Sub
            ' The screen radius comes from the point left of the centre; e.g. centre (1000,500)
            ' with radius 200 gives (800,500), both mapped before measuring.
            Dim st As PointDouble = New PointDouble
            st.X = ori.X - radius
            st.Y = ori.Y
            ori = CadObj.RealToSrc(ori)
            st = CadObj.RealToSrc(st)
            radius = ComponentMath.CalcDistance(st, ori)

            Func.ComponentMath.DrawArc(ori, radius, sAng, eAng, CadObj, False)
        Else
            ' The cursor p is already in screen coordinates, so only the last traced point is
            ' converted.
            Dim st As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim en As New PointDouble(p.X, p.Y)
            Func.ComponentMath.DrawLine(st, en, CadObj, False)
        End If

    End Sub

    ''' <summary>
    ''' A typed point in draw mode records a straight segment from the last two traced points,
    ''' whatever the value of state.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Style = 3 Then
            MouseMoveFlag = True
            If CadObj.TraceReal.Length = 1 Then Exit Sub
            If lineObjs Is Nothing Then
                ReDim lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            CadObj.SetTipInfo(CadLib.TipType.tipSpecial, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
        End If
    End Sub
    '键盘输入
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Pick and automatic modes reset, then hide and re-show the floor layers of the current
        ' paper. Draw mode resets on Escape (27) and switches to arc input on A or a (65 or 97);
        ' other keys are ignored.
        If Style = 1 Then
            ResetState()
            Dim cno() As Integer = Nothing
            PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), cno)
            LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, cno)
            LayerVisibleClass.SetfloorLayerVisible(g_db, CadObj, cno)
            CadObj.Repaint(1)
        ElseIf Style = 2 Then
            ResetState()
            Dim cno() As Integer = Nothing
            PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), cno)
            LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, cno)
            LayerVisibleClass.SetfloorLayerVisible(g_db, CadObj, cno)
            CadObj.Repaint(1)
        ElseIf Style = 3 Then
            If key = 27 Then
                ResetState()
                Exit Sub
            End If
            If key = Asc("a") Or key = Asc("A") Then
                state = 1
            End If
        Else
            ResetState()
        End If
    End Sub
    '自动生成外墙防水
    Private Sub CreateOutWallFS()
        ' Finds the largest closed areas from the wall layer. objsResult and closeResult are
        ' parallel arrays indexed together. If none is found, the selection is cleared and nothing
        ' is created.
        Dim closed As New CloseClass
        Dim objsResult() As Collection = Nothing
        Dim closeResult() As Collection = Nothing
        closed.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        closed.GetMaxCloseArea(CadObj, objsResult, closeResult)
        If objsResult Is Nothing OrElse objsResult.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        ' One step covers everything generated in this run.
        CadObj.NewStep()
        For i As Integer = 0 To objsResult.Length - 1
            Dim transResult As Collection = Nothing
            ' Each area is transformed into a collection of CloseInfo pieces, and each piece is
            ' laid separately.
            closed.TransformIntOutClose(CadObj, objsResult(i), closeResult(i), transResult, False)
            CreateOutWallFS(closeResult(i), transResult)
        Next
        closed = Nothing
    End Sub
    Private Sub CreateOutWallFS(ByVal Closept As Collection, ByVal objs As Collection)
        ' objs is a one-based Collection. Pieces shorter than 1 unit and pieces overlapping
        ' existing waterproofing are skipped.
        If Closept Is Nothing Then Exit Sub
        Dim fcolse As CadLib.GraphicsBlock = Nothing
        For i As Integer = 1 To objs.Count
            Dim cinfo As CloseInfo = objs(i)
            If cinfo.Obj.CalcLen < 1 Then Continue For
            If IsLineCoincide(cinfo.Obj) Then Continue For '防水是否重合
            LayOutWallFS(cinfo.fno, cinfo.fid, cinfo.Obj, GetCurType())
        Next
    End Sub

    ''' <summary>
    ''' Given one wall edge, looks in QCNO1 and then QCNO2 for the shape with the same fid that
    ''' overlaps obj. It returns the shape with that fid from the other layer through intObj. It
    ''' returns False if obj is Nothing, the record type is 0 or below, or neither layer overlaps.
    ''' </summary>
    Private Function GetIntObjByOutBW(ByVal fno As Integer, ByVal fid As Integer, ByVal obj As CadLib.GraphicsBlock, ByRef intObj As CadLib.GraphicsBlock) As Boolean
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetObjValue(fno, fid, Rec)
        If obj Is Nothing Then Return False
        If Rec.type <= 0 Then
            Return False
        End If
        Dim mbr As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        Dim _rec As New CadLib.GraphyRec
        Dim _obj As CadLib.GraphicsBlock = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO1), fid, _rec)
        If Not _obj Is Nothing Then
            If OverlayClass.IsOverLineGraphy(_obj, obj) Then
                intObj = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO2), fid)
                Return True
            Else

                _obj = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO2), fid, _rec)
                If Not _obj Is Nothing Then
                    If OverlayClass.IsOverLineGraphy(_obj, obj) Then
                        intObj = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO1), fid)
                        Return True
                    End If
                    Return False

                Else
                    Return False
                End If

            End If
        Else
            _obj = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO2), fid, _rec)
            If Not _obj Is Nothing Then
                If OverlayClass.IsOverLineGraphy(_obj, obj) Then
                    intObj = CadObj.GetObjValue(GetRealCNO(ComponentLib.WallClass.QCNO1), fid)
                    Return True
                End If
                Return False
            Else
                Return False
            End If
        End If
    End Function
    '布置外墙防水
    Public Sub LayOutWallFS(ByVal Fno As Integer, ByVal Fid As Integer, ByVal graphy As CadLib.GraphicsBlock, ByVal type As Integer)
        ' Same placement steps as LayOutWall; this one is called by automatic generation.
        Dim status As Integer = LayParamClass.ApendLayParam
        Dim grec As New GraphyRec
        grec.fid = ProjFid.NextVal()
        grec.type = type
        grec.status = status
        grec.caption = DBOperationClass.GetNameByType(grec.type)
        Dim _PenCode As Integer = DBOperationClass.GetLayPenCode(grec.type)
        If TypeOf graphy Is CadLib.PolyLineBlock Then
            GetLineWallLabPs(Fid, graphy) '获取线墙标注点
            AddLines(RealBWLabCNO, grec, CadObj, IntWallLabPs, _PenCode, 0)
            graphy.PenCode = _PenCode
            Me.AddGraphy(graphy, RealBWCNO, grec)
        Else
            GetArcWallLabPs(Fid, graphy) '获取弧墙标注点
            AddLines(RealBWLabCNO, grec, CadObj, IntWallLabPs, _PenCode, 0)
            graphy.PenCode = _PenCode
            Me.AddGraphy(graphy, RealBWCNO, grec)
        End If

        '文字标注
        Dim _pts(1) As PointDouble
        _pts(0) = IntWallLabPs(1)
        _pts(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400.0)

        Dim angle As Integer = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2.0, .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2.0}, IntWallLabPs(0))
        AddPosFont(RealBWFCNO, grec, CadObj, _pts(0), _pts(1), angle, _PenCode)
    End Sub

    '判断外墙被面是否重合
    Public Function IsLineCoincide(ByVal Graphy As CadLib.GraphicsBlock) As Boolean
        ' Collects RealBWCNO shapes inside Graphy's bounding rectangle and keeps those with the
        ' waterproofing pen code or the code after it. It returns True on the first one that
        ' overlaps Graphy, and False for Nothing.
        If Graphy Is Nothing Then Return False
        Dim _mbr As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(Graphy, _mbr)
        Dim _objs() As CadLib.GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, _mbr, RealBWCNO, _objs)
        If Not _objs Is Nothing Then
            Dim _pen As Integer = DBOperationClass.GetLayPenCode("外墙防水")
            For Each obj As CadLib.GraphicsBlock In _objs
                If obj.PenCode = _pen Or obj.PenCode = _pen + 1 Then
                    If OverlayClass.IsOverLineGraphy(obj, Graphy) Then
                        Return True
                    End If
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function
    '获取墙类型
    Private Function GetWallType(ByVal fno As Integer, ByVal fid As Integer) As String
        ' Maps wall class names to three groups: concrete walls to "砼墙", masonry walls, partitions
        ' and brick footings to "砖墙", and parapet panels to "栏板". Other classes, type 0 and type
        ' -1 give an empty string.
        Dim type As Integer = 0
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByFid(fno, fid, Rec)
        type = Rec.type
        If type = 0 OrElse type = -1 Then Return ""
        Dim classname As String = DBOperationClass.GetClassName(type)
        Select Case classname
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return "栏板"
        End Select
        Return ""
    End Function
    Private Function GetWallId(ByVal name As String) As Integer
        Dim DataSet As DataSet = Nothing
        ' The ? placeholders are filled in the order added: name, then current paper.
        Dim sSql As String = "select a.id from ins_cpt_item a ,pub_cpt_item b where b.name=? and b.id=a.pub_id and a.pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        ' Returns 0 on query failure or when no row matches; otherwise the first row's id.
        If g_db.QueryInterfacePara(sSql, DataSet, "得名称构件id出错！") = False Then
            Return 0
        End If
        If DataSet.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return DataSet.Tables(0).Rows(0).Item(0)
    End Function
    '设置初始化
    Private Sub SetLayInitState()
        ' Limits selection to the two wall-edge layers and clears any selection. It is called
        ' after every pick so the next edge can be chosen.
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(WallClass.QCNO1)
        CNOArry(1) = GetRealCNO(WallClass.QCNO2)
        CadObj.SetTool(0, CNOArry, True)
        CadObj.SetTipInfo(1, "请选择墙边线", "")
        CadObj.SetStatusTip("请选择墙边线")
        CadObj.SetCursor(2)
        CadObj.ClearSelected(True)
    End Sub
    Private Sub SetDrawInitState()
        ' Clears all draw-mode shapes, arc points, trace points and temporary drawing.
        ' MouseMoveFlag is left as it was.
        lineObjs = Nothing
        ArcObjs = Nothing
        ps = Nothing
        state = 0 : MouseMoveArc = False
        Msg = ""
        CadObj.SetTool(3, Nothing, True)
        CadObj.SetTipInfo(CadLib.TipType.tipNormal, "", "")
        CadObj.SetCursor(1)
        CadObj.ResetTracePS()
        DeleteTempDrawing()
        CadObj.SetStatusTip("")
    End Sub

End Class
