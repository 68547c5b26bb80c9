' Builds top-opening waterproofing regions (labelled 上口防水 in the code) as closed shapes on a
' dedicated shape layer, each with a label on a companion layer that shares the same fid. Init
' shows SKFSDlg and then follows the shared style value: style 1 finds every closed loop at once,
' style 2 hands mouse and key events to a DrawAreaModleClass until a right click closes an area,
' and style 3 builds one loop around each left-clicked point. Styles 1 and 3 first redraw
' side-wall and outer-wall waterproofing lines onto the temporary layer and search that layer for
' closed loops with CloseClass. Each loop is turned into a union block by one of the ApendSKFS
' overloads, which also add the label.
Imports CadLib
Imports Func

Public Class SKFSClass
    Inherits BaseClass
    ''' <summary>
    ''' Layer codes for the shape layer and its label layer. Delete and CopyObj reach the label
    ''' layer as the shape layer's real number plus one, so the two real numbers must stay adjacent.
    ''' </summary>
    Public Shared SKFSCNO As Integer = 817
    Public Shared SKFSFCNO As Integer = 818
    ''' <summary>
    ''' Real layer numbers resolved once per instance from the shared codes. All drawing and
    ''' deletion in this class goes through these.
    ''' </summary>
    Public RealSKFSCNO, RealSKFSFCNO As Integer

    ''' <summary>
    ''' Shared by every instance and read by each event handler. Only 1, 2 and 3 start a mode; any
    ''' other value makes Init return without repainting or ending the command.
    ''' </summary>
    Public Shared style As Integer = 0

    ''' <summary>
    ''' In style 3, Init prepares this closed-area helper on the temporary layer, and each later
    ''' LeftClick searches with it. Init must therefore run before any click.
    ''' </summary>
    Public clo As CloseClass
    ''' <summary>
    ''' Created only when Init runs in style 2. The style-2 branches of TextEnter, RightClick,
    ''' LeftClick and MouseMove use it without a null check.
    ''' </summary>
    Private DrawAreaObj As DrawAreaModleClass

    ''' <summary>
    ''' Resolves both real layer numbers before any drawing, so Delete and ApendSKFS target the
    ''' right layers.
    ''' </summary>
    Public Sub New()
        RealSKFSCNO = GetRealCNO(SKFSCNO)
        RealSKFSFCNO = GetRealCNO(SKFSFCNO)
        clo = New CloseClass
    End Sub

    '处理快捷键事件
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Style 2 keeps the command alive as long as the area tool handles the key. Every other
        ' case resets state, which is how the class ends a command after a failure or a finished
        ' batch.
        If style = 2 Then
            If DrawAreaObj Is Nothing Then
                ResetState()
            Else
                If Not DrawAreaObj.subKeyPress(key) Then
                    ResetState()
                End If
            End If
        Else
            ResetState()
        End If
    End Sub

    ''' <summary>
    ''' Starts the command: it needs a current component row and an OK from the dialog, then creates
    ''' the shape layer and the temporary layer before branching on style.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        '调用SKFSDlg对话框
        If SKFSDlg.ShowDialog() <> DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        '创建上口防水图层
        InitLayer("上口防水")
        ' The temporary layer is where helper lines are drawn and where CloseClass looks for
        ' closed loops.
        InitLayer("临时图层")

        If style = 1 Then ''''如果是第一种方式
            ' Style 1 rebuilds everything. Cancelling the confirmation leaves existing shapes
            ' untouched and ends the command.
            If IsContinu() = False Then
                KeyPress(0)
                Exit Sub
            End If
            ' The temporary layer is cleared both before and after generation, so helper lines
            ' from the batch never stay in the drawing.
            DeleteTempDrawing()
            Dim proForm As New Func.MarqueeProgressClass
            proForm.StartProgress("正在生成上口防水...")
            Try
                CreateSKFS1()
            Finally
                proForm.EndProgress()
            End Try
            proForm.EndProgress()
            DeleteTempDrawing()
            KeyPress(0)
        ElseIf style = 2 Then ''''如果是第二种方式
            ' Style 2 stays interactive. Shapes are only created later, in RightClick.
            DrawAreaObj = New DrawAreaModleClass
            DrawAreaObj.subInit(CadObj, False)
            CadObj.Repaint(1)
        ElseIf style = 3 Then ''''如果是第三种方式
            ' Style 3 draws the helper lines once up front, so each LeftClick only has to search
            ' the temporary layer.
            SetCreateInitState()
            ApendTempGraphy()
            clo.CalParam(CadObj, GetRealCNO(BaseComponet.TCNO))
        Else
            ' Unknown styles end here without calling KeyPress, so state is not reset.
            Exit Sub
        End If
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Arms the point tool and clears traced points, so the next left click supplies a fresh
    ''' TraceReal(0).
    ''' </summary>
    Private Sub SetCreateInitState()
        CadObj.SetTipInfo(TipType.PromptingTip, "单击侧壁防水或者外墙防水围成闭合区域内一点", "")
        CadObj.SetStatusTip("单击闭合区域内一点")
        CadObj.SetTool(ToolInfo.PointTool, Nothing, True)
        CadObj.SetCursor(CursorType.DrawCursor)
        CadObj.ResetTracePS()
    End Sub
    ''' <summary>
    ''' Asks before a full rebuild. On OK it deletes every existing shape together with its label
    ''' and returns True; on cancel it returns False and deletes nothing.
    ''' </summary>
    Private Function IsContinu() As Boolean
        '提示操作者是否操作
        If MsgBox("将删除原有上口防水是否继续", MsgBoxStyle.OkCancel, "是否删除上口防水") = MsgBoxResult.Ok Then
            '删除原来的上口防水
            Dim fids() As Integer = Nothing
            CadObj.GetAllObjs(RealSKFSCNO, fids)
            If fids IsNot Nothing Then
                For i As Integer = 0 To fids.Length - 1
                    ' Delete also removes the label on the next layer that has the same fid.
                    Me.Delete(RealSKFSCNO, fids(i))
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function

    '处理文本输入事件
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Only forwards text in style 2, where DrawAreaObj exists.
        If style = 2 Then
            DrawAreaObj.subTextEnter(Value1, Value2)
        End If
    End Sub
    '右键生成区域
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' In style 2 a right click asks the area tool to finish. If it refuses, the tool is
        ' cleared and Esc (27) ends the command.
        If style = 2 Then
            If Not DrawAreaObj.subRightClick(X, Y, ret) Then
                DrawAreaObj.ClearParam()
                KeyPress(27)
                Exit Sub
            End If
            Dim AreaObjs() As Collection = Nothing
            ' CreateArea returns one collection of boundary points per closed area. Each becomes a
            ' separate shape inside the same new step.
            DrawAreaObj.CreateArea(AreaObjs)
            If AreaObjs IsNot Nothing Then
                CadObj.NewStep()
                For i As Integer = 0 To AreaObjs.Length - 1
                    DrawSKFS(AreaObjs(i))
                Next
            End If
            ' Clearing and then re-initialising the tool lets the user draw another area without
            ' running Init again.
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            CadObj.Repaint(1)
        Else
            ' Outside style 2, a right click acts as Esc.
            KeyPress(27)
        End If
    End Sub
    '绘制上口防水
    Public Sub DrawSKFS(ByVal BoardPS As Collection)
        ' Converts one area boundary into separate polyline and arc arrays that ApendSKFS can
        ' consume. Each item is a UserPoint whose fno/fid names the boundary object it lies on.
        Dim ArcObjs() As ArcBlock = Nothing
        Dim LineObjs() As PolyLineBlock = Nothing
        Dim Obj As GraphicsBlock = Nothing
        ' Item 1 is skipped, so the loop starts at 2. Only items 2 through Count are turned into
        ' boundary objects.
        For i As Integer = 2 To BoardPS.Count
            Obj = CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TypeOf Obj Is PolyLineBlock Then
                If LineObjs Is Nothing Then
                    ReDim LineObjs(0)
                    LineObjs(LineObjs.Length - 1) = CType(Obj, PolyLineBlock)
                Else
                    ' The arrays grow by one element per match. With three polylines the sizes go
                    ' 1, 2, 3, and the new element is always the last index.
                    ReDim Preserve LineObjs(0 To LineObjs.Length)
                    LineObjs(LineObjs.Length - 1) = CType(Obj, PolyLineBlock)
                End If
            Else
                ' Any object that is not a PolyLineBlock is stored as an ArcBlock.
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(0 To ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CType(Obj, ArcBlock)
            End If
        Next
        ' The label position is computed from the same polyline and arc arrays that form the
        ' shape.
        Dim tempPt As PointDouble = GetLabLoction(LineObjs, ArcObjs)
        ApendSKFS(LineObjs, ArcObjs, tempPt, GetCurType())
    End Sub
    Public Sub ApendSKFS(ByVal lineObjs() As PolyLineBlock,
                      ByVal ArcObjs() As ArcBlock,
                      ByVal temppt As PointDouble,
                      ByVal type As Integer)

        ' Registers a new layer-parameter record and stores its status on the record. The record
        ' is shared by the shape and its label.
        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim GrapRec As New GraphyRec
        ' The shape and the label get one fid from the project sequence, which is what lets Delete
        ' and CopyObj pair them.
        GrapRec.fid = ProjFid.NextVal()
        GrapRec.type = type
        GrapRec.status = status
        GrapRec.caption = DBOperationClass.GetNameByType(GrapRec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(GrapRec.type)

        ' The shape layer gets the pen code for both pen arguments. The label layer gets it as the
        ' label's pen.
        AddUnion(RealSKFSCNO, GrapRec, CadObj, lineObjs, ArcObjs, penCode, penCode)
        AddFont(RealSKFSFCNO, GrapRec, CadObj, temppt, temppt, penCode)

    End Sub
    ''' <summary>
    ''' Style 2 forwards the click. Style 3 searches for a closed loop around the clicked point and
    ''' adds a shape if one is found.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 2 Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        ElseIf style = 3 Then
            CadObj.NewStep()
            Dim temp As Collection = Nothing
            ' TraceReal(0) is the point captured by the point tool. The search runs on the
            ' temporary layer that Init prepared.
            If GetCreateArea(clo, GetRealCNO(BaseComponet.TCNO), CadObj.TraceReal(0), temp) = True Then
                ApendSKFS(temp, GetCurType())
            End If
            ' Re-arms the point tool whether or not a loop was found, so the user can keep
            ' clicking.
            SetCreateInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    Public Function GetCreateArea(ByVal clo As CloseClass, ByVal fno As Integer, ByVal Pt As PointDouble, ByRef cPs As Collection) As Boolean
        ' Looks for a closed loop around Pt using search boxes that grow each round. Each round
        ' takes the nearest boundary hit to the left of Pt and asks CloseClass for the loop
        ' through it. The first non-empty loop is returned in cPs with True; otherwise it returns
        ' False.
        Dim pts As Collection = Nothing
        Dim length As Double = 0
        Dim refid As Integer
        Dim ids() As Integer = Nothing
        ' The half-width is i*3000, so round 1 searches a 6000-wide square and round 10 a
        ' 60000-wide square around Pt.
        For i As Integer = 1 To 10
            Dim mbr As New MBRVar
            GetMbr(Pt, i * 300 * 10, mbr)
            ids = Nothing
            If CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True) = False Then
                Continue For
            End If
            If ids Is Nothing Then
                Continue For
            End If
            If ids.Length = 0 Then
                Continue For
            End If
            ' GetOrderLine only sets refid when it finds a hit, so refid must start at 0 for the
            ' zero check below to mean "nothing found".
            refid = 0
            ' length is passed by reference and keeps the previous round's nearest distance. Later
            ' rounds therefore only accept hits at least that far to the left.
            GetOrderLine(Pt, fno, ids, length, refid)
            If refid = 0 Then
                Continue For
            End If
            ' The loop is traced from the chosen boundary object, refid, and the clicked point.
            clo.GetCloseAreaByPt(CadObj, fno, refid, Pt, pts, Nothing)
            If pts IsNot Nothing AndAlso pts.Count <> 0 Then
                cPs = pts
                clo = Nothing
                Return True
            End If
        Next
        Return False
    End Function
    '找到最近的线
    Public Sub GetOrderLine(ByVal pt As PointDouble,
                            ByVal fno As Integer,
                            ByVal fids() As Integer,
                            ByRef minLength As Double,
                            ByRef refid As Integer)
        ' Casts a horizontal line through pt and keeps the object whose crossing is the closest
        ' one at or left of pt, while still at least minLength away. It returns that object's fid
        ' in refid and its distance in minLength.
        Dim Obj As GraphicsBlock = Nothing
        Dim fid As Integer = 0
        Dim DownPt As PointDouble = pt
        Dim UpPt As PointDouble = pt
        ' The second point only sets the direction of the horizontal line; its X offset of 5000 is
        ' not a search limit.
        UpPt.X += 5000
        Dim tempGrap As GraphyRec
        Dim minDis As Double = Double.MaxValue
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i)
            Obj = CadObj.GetObjValue(fno, fid)
            If Obj Is Nothing Then
                Continue For
            End If
            '获取延伸线与图形的交点
            Dim tPt As New PointDouble
            Dim startAng As Double
            Dim endAng As Double
            If TypeOf Obj Is PolyLineBlock Then
                ' Only the first segment of a polyline, ps(0) to ps(1), is tested. A hit counts
                ' only if IsBreakLine accepts it for that segment.
                tPt = ComponentMath.GetTowLineIntersecPt(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), DownPt, UpPt)
                If ComponentMath.IsBreakLine(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), tPt) = False Then
                    Continue For
                End If
                ' The distance is pt.X - tPt.X, which is positive for crossings to the left. With
                ' pt.X = 1000, crossings at 400 and 800 give 600 and 200, so the object at 800
                ' wins; a crossing at 1200 gives -200 and fails the first round, where minLength
                ' is 0.
                If pt.X - tPt.X >= minLength Then
                    If pt.X - tPt.X < minDis Then
                        minDis = pt.X - tPt.X
                        refid = fid
                    End If
                End If
            ElseIf TypeOf Obj Is ArcBlock Then
                Dim Centerpt As PointDouble
                Dim radiu As Double
                Dim PTS() As PointDouble = Nothing
                Centerpt = ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
                radiu = ComponentMath.GetRadiusByMbr(Obj.DblMbr)
                ' The arc's stored angles are each taken as 360 minus the value and passed end
                ' first. The same conversion is used wherever arcs are redrawn in this class.
                endAng = 360 - CType(Obj, ArcBlock).EndAng
                startAng = 360 - CType(Obj, ArcBlock).StartAng
                ComponentMath.GetArcLineIntersectPt(DownPt, UpPt, Centerpt, radiu, endAng, startAng, PTS)
                If PTS Is Nothing Then
                    Continue For
                End If
                For j As Integer = 0 To PTS.Length - 1
                    If ComponentMath.IsBreakArc(Centerpt, radiu, endAng, startAng, PTS(j)) Then
                        tPt = PTS(j)
                        ' Each arc crossing passes the same left-side and minimum-distance tests
                        ' as polylines, so an arc can supply the nearest hit.
                        If pt.X - tPt.X >= minLength AndAlso pt.X - tPt.X < minDis Then
                            minDis = pt.X - tPt.X
                            refid = fid
                        End If
                    End If
                Next
            End If


        Next
        ' minLength is only updated when a hit was found. Otherwise the caller's value is kept for
        ' the next round.
        If refid = 0 Then Exit Sub
        tempGrap = New GraphyRec
        CadObj.GetRecByfid(fno, refid, tempGrap)
        If tempGrap.type <> 0 Then
            minLength = minDis
            Exit Sub
        End If
        refid = refid

        minLength = minDis
    End Sub
    '得到包含此点的边查询Mbr
    Public Sub GetMbr(ByVal pt As PointDouble, ByVal Width As Integer, ByRef mbr As MBRVar)
        ' Builds a square of half-width Width around pt. For pt (100, 200) and Width 3000, X runs
        ' from -2900 to 3100 and Y from -2800 to 3200.
        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width
        mbr.YMin = pt.Y - Width
        mbr.YMax = pt.Y + Width
    End Sub
    ''' <summary>
    ''' Live mouse tracking is only needed while the style-2 area tool is active.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If style = 2 Then
            DrawAreaObj.subMouseMove(p)
        End If
    End Sub
    ''' <summary>
    ''' Removes the shape and the label that shares its fid on the next layer.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function
    '数据拷贝,将yPaperId图框上的构件放到mPaperId上，comptype代表需要拷贝的构件类型
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)

        ' Copies shapes and labels from one drawing sheet to another. Shapes with the requested
        ' pen code are first cleared from both target layers, so repeated copies do not pile up.
        Dim fnos(1) As Integer
        fnos(0) = CadObj.GetRealFno(mPaperId, SKFSCNO)
        fnos(1) = CadObj.GetRealFno(mPaperId, SKFSFCNO)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(fnos, penCode, CadObj)
        InitLayer("上口防水", mPaperId)

        Dim types() As Integer = Nothing
        Dim ids() As Integer = Nothing
        ' CopyCom fills two parallel arrays: types(i) is a source type and ids(i) is the type to
        ' write on the target.
        CopyCom(yPaperId, mPaperId, comptype, types, ids)

        Dim SourceFno As Integer = 0
        Dim DestFno As Integer = 0
        SourceFno = CadObj.GetRealFno(yPaperId, SKFSCNO)
        DestFno = CadObj.GetRealFno(mPaperId, SKFSCNO)
        If types Is Nothing Then Exit Sub
        Dim tempObj As GraphicsBlock
        Dim tids() As Integer = Nothing
        For i As Integer = 0 To types.Length - 1
            tids = Nothing
            LayerObjectClass.GetFidsByType(SourceFno, CadObj, types(i), tids)
            If tids Is Nothing OrElse tids.Length = 0 Then
                Continue For
            End If
            ' Objects found under the source type types(i) are written with the target type
            ' ids(i), and with that type's caption.
            Dim t As Integer = ids(i)
            Dim rec As New GraphyRec
            rec.caption = DBOperationClass.GetNameByType(t)
            rec.type = t
            For j As Integer = 0 To tids.Length - 1
                Dim oldfid As Integer = tids(j)
                Dim fid As Integer = ProjFid.NextVal()
                ' The source object's layer parameters are duplicated and the resulting status is
                ' used for the copy.
                Dim paramValue As Integer = LayParamClass.EditLayParam(CadObj, SourceFno, oldfid, 0, 0)
                rec.fid = fid
                rec.status = paramValue
                tempObj = CadObj.GetObjValue(SourceFno, oldfid)
                ' The shape and label copies share one record, so they share the new fid, just as
                ' new shapes do.
                CadObj.AppendObject(DestFno, tempObj, rec)
                tempObj = CadObj.GetObjValue(SourceFno + 1, oldfid)
                CadObj.AppendObject(DestFno + 1, tempObj, rec)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes helper lines and resets the tool state when the command is left.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        Me.ClearState()
        CadObj.Repaint(1)
    End Sub
    '生成外墙上口防水
    Private Sub CreateOutWall(ByRef AreaObjs() As GraphicsBlock)
        ' Turns each outermost closed loop found on the wall layer into a union block of its
        ' boundary objects. If there are none, it clears the selection and leaves AreaObjs as
        ' Nothing.
        Dim clo As New CloseClass
        Dim OutCloss() As Collection = Nothing
        Dim OutTemppts() As Collection = Nothing

        clo.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        clo.GetMaxCloseArea(CadObj, OutCloss, OutTemppts)
        If OutCloss Is Nothing OrElse OutCloss.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        Dim Unions(OutCloss.Length - 1) As UnionBlock
        For i As Integer = 0 To OutCloss.Length - 1
            '闭合区域转实体
            Dim OutCloseArea As Collection = Nothing
            ' Each loop is converted with its matching entry in OutTemppts, so both arrays must
            ' use the same index.
            clo.TransformIntOutClose(CadObj, OutCloss(i), OutTemppts(i), OutCloseArea, False)
            Dim Pts As New Collection
            '将microsoft.visualbasic.collection转换为 Collection
            For j As Integer = 1 To OutCloseArea.Count
                ' Collection items are 1-based, so j runs from 1 to Count.
                Pts.Add(CType(OutCloseArea(j), CloseInfo).Obj)
            Next
            Dim retObj As New UnionBlock
            retObj.data = Pts
            Unions(i) = retObj
        Next
        clo = Nothing
        AreaObjs = Unions
    End Sub
    ''' <summary>
    ''' Redraws the boundary helpers onto the temporary layer. Every side-wall waterproofing object
    ''' is drawn with flag 1; only insulation-layer objects that FilterOutWallFSFids keeps are
    ''' drawn, with flag 0.
    ''' </summary>
    Private Sub ApendTempGraphy()
        Dim tempFids() As Integer = Nothing
        '添加上口防水线
        Dim break As GirderBreakClass = New GirderBreakClass
        break.CadObj = CadObj
        ' Everything drawn by this helper lands on the temporary layer, where the closed-area
        ' searches run.
        break.fno = GetRealCNO(BaseComponet.TCNO)
        tempFids = Nothing
        CadObj.GetAllObjs(GetRealCNO(CBFSClass.CBFSCNO), tempFids)
        Dim ob As GraphicsBlock
        If tempFids IsNot Nothing Then
            For i As Integer = 0 To tempFids.Length - 1
                ob = CadObj.GetObjValue(GetRealCNO(CBFSClass.CBFSCNO), tempFids(i))
                break.DrawObj(ob, 1)
            Next
        End If

        tempFids = Nothing
        CadObj.GetAllObjs(GetRealCNO(BaoWenClass.BWCNO), tempFids)
        Dim tempIds() As Integer = Nothing
        ' Only insulation-layer objects carrying the outer-wall waterproofing pen code are kept
        ' for drawing.
        FilterOutWallFSFids(GetRealCNO(BaoWenClass.BWCNO), tempFids, tempIds)
        If tempIds IsNot Nothing Then
            Dim tOb As GraphicsBlock
            For i As Integer = 0 To tempIds.Length - 1
                tOb = CadObj.GetObjValue(GetRealCNO(BaoWenClass.BWCNO), tempIds(i))
                break.DrawObj(tOb, 0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Style 1 batch: draws helpers, finds every closed loop on the temporary layer, and offers
    ''' each one to ApendSKFS. ApendSKFS creates a shape only for loops that touch a typed object.
    ''' </summary>
    Private Sub CreateSKFS1()


        '添加侧壁防水,外墙防水
        ApendTempGraphy()
        CadObj.NewStep()

        Dim clo As New CloseClass
        Dim cplys() As Collection = Nothing
        clo.CalParam(CadObj, GetRealCNO(BaseComponet.TCNO))
        clo.GetAllClose(CadObj, GetRealCNO(BaseComponet.TCNO), cplys)
        ' With no loops, nothing is created and the method returns before repainting; Init still
        ' repaints afterwards.
        If cplys Is Nothing Then Exit Sub
        If cplys.Length = 0 Then Exit Sub
        For i As Integer = 0 To cplys.Length - 1
            Me.ApendSKFS(cplys(i), GetCurType())
        Next
        clo = Nothing
        CadObj.Repaint(1)
    End Sub
    '过滤外墙防水
    Private Sub FilterOutWallFSFids(ByVal wqfsfno As Integer, ByVal wqfsfids() As Integer, ByRef refids() As Integer)
        ' Appends to refids each fid whose object uses the outer-wall waterproofing pen code or
        ' that code plus one. refids stays Nothing when nothing matches.
        If wqfsfids Is Nothing Then Exit Sub
        Dim WqfsPencode As Integer = DBOperationClass.GetLayPenCode("外墙防水")
        For i As Integer = 0 To wqfsfids.Length - 1
            Dim tOb As GraphicsBlock = CadObj.GetObjValue(wqfsfno, wqfsfids(i))
            If tOb Is Nothing Then Continue For
            If tOb.PenCode = WqfsPencode Or tOb.PenCode = WqfsPencode + 1 Then
                ' The result grows one element per match, so matches keep the order of the input
                ' fids.
                If refids Is Nothing Then
                    ReDim refids(0)
                Else
                    ReDim Preserve refids(refids.Length)
                End If
                refids(refids.Length - 1) = wqfsfids(i)
            End If
        Next
    End Sub
    '创建上口防水围成的面积
    Private Sub CreateSKFS()
        ' Combines outer-wall unions with the unions built by CreateDBFS. For every non-null pair,
        ' it redraws the two overlay results on a freshly cleared temporary layer and adds a shape
        ' for each closed loop found there.
        Dim wqfs() As GraphicsBlock = Nothing
        CreateOutWall(wqfs)
        If wqfs Is Nothing Then Exit Sub
        Dim dbfs() As GraphicsBlock = Nothing
        CreateDBFS(dbfs)
        If dbfs Is Nothing Then Exit Sub
        For Each Ob1 As GraphicsBlock In wqfs
            If Ob1 Is Nothing Then Continue For
            For Each Ob2 As GraphicsBlock In dbfs
                If Ob2 Is Nothing Then Continue For
                Dim ret1() As GraphicsBlock = Nothing
                Dim ret2() As GraphicsBlock = Nothing
                ' Argument order matters: the first call takes Ob2 then Ob1, the second Ob1 then
                ' Ob2. A pair is skipped unless both calls return something.
                OverlayClass.GetNotOverObjLine(CadObj, Ob2, Ob1, ret1)
                If ret1 Is Nothing Then Continue For
                OverlayClass.GetOverObj1Graphy(CadObj, Ob1, Ob2, ret2)
                If ret2 Is Nothing Then Continue For
                Dim temppts As New Collection
                For j As Integer = 0 To ret1.Length - 1
                    temppts.Add(ret1(j))
                Next
                For j As Integer = 0 To ret2.Length - 1
                    temppts.Add(ret2(j))
                Next
                ' The temporary layer is cleared for every pair, so each loop search only sees
                ' that pair's lines.
                DeleteTempDrawing()
                Dim break As GirderBreakClass = New GirderBreakClass
                break.CadObj = CadObj
                break.fno = GetRealCNO(BaseComponet.TCNO)

                For Each Ob3 As GraphicsBlock In ret1
                    If Ob3 Is Nothing Then Continue For
                    If TypeOf Ob3 Is PolyLineBlock Then
                        Dim ps() As PointDouble = CType(Ob3, PolyLineBlock).ps
                        If ps Is Nothing Then Continue For
                        ' Polylines are drawn as closed rings, with a final edge from the last
                        ' point back to the first.
                        For k As Integer = 0 To ps.Length - 2
                            break.DrawLine(ps(k), ps(k + 1), 0)
                        Next
                        break.DrawLine(ps(ps.Length - 1), ps(0), 0)
                    ElseIf TypeOf Ob3 Is ArcBlock Then
                        Dim Centerpt As PointDouble
                        Dim Radius As Double
                        Dim startAng, endAng As Double
                        Centerpt = ComponentMath.GetOriginPtByMbr(CType(Ob3, ArcBlock).DblMbr)
                        Radius = ComponentMath.GetRadiusByMbr(CType(Ob3, ArcBlock).DblMbr)
                        endAng = 360 - CType(Ob3, ArcBlock).EndAng
                        startAng = 360 - CType(Ob3, ArcBlock).StartAng
                        break.DrawArc(Centerpt, Radius, endAng, startAng, 0)
                    End If
                Next
                For Each Ob3 As GraphicsBlock In ret2
                    If Ob3 Is Nothing Then Continue For
                    If TypeOf Ob3 Is PolyLineBlock Then
                        Dim ps() As PointDouble = CType(Ob3, PolyLineBlock).ps
                        If ps Is Nothing Then Continue For
                        For k As Integer = 0 To ps.Length - 2
                            break.DrawLine(ps(k), ps(k + 1), 0)
                        Next
                        break.DrawLine(ps(ps.Length - 1), ps(0), 0)
                    ElseIf TypeOf Ob3 Is ArcBlock Then
                        Dim Centerpt As PointDouble
                        Dim Radius As Double
                        Dim startAng, endAng As Double
                        Centerpt = ComponentMath.GetOriginPtByMbr(CType(Ob3, ArcBlock).DblMbr)
                        Radius = ComponentMath.GetRadiusByMbr(CType(Ob3, ArcBlock).DblMbr)
                        endAng = 360 - CType(Ob3, ArcBlock).EndAng
                        startAng = 360 - CType(Ob3, ArcBlock).StartAng
                        break.DrawArc(Centerpt, Radius, endAng, startAng, 0)
                    End If
                Next

                ' This local helper replaces the class field only inside the pair loop.
                Dim clo As New CloseClass
                Dim cplys() As Collection = Nothing
                clo.CalParam(CadObj, GetRealCNO(BaseComponet.TCNO))
                clo.GetAllClose(CadObj, GetRealCNO(BaseComponet.TCNO), cplys)
                If cplys Is Nothing Then Continue For
                If cplys.Length = 0 Then Continue For
                For k As Integer = 0 To cplys.Length - 1
                    Me.ApendSKFS(cplys(k), GetCurType())
                Next
                clo = Nothing
            Next
        Next
    End Sub
    '添加上口防水
    Private Sub ApendSKFS(ByVal midps As Collection, ByVal type As Integer)
        ' Turns a closed-loop point list into a union shape with a label. Consecutive UserPoints
        ' i-1 and i define one edge, starting with items 1 and 2.
        Dim status As Integer
        Dim bound As Boolean = False
        Dim lines As New Collection
        For i As Integer = 2 To midps.Count
            Dim p As UserPoint = midps(i)
            ' A fid of -1 marks an edge that belongs to no object, so it becomes a straight line
            ' between the two points.
            If p.fid = -1 Then
                lines.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))

            Else
                Dim Gr As New GraphyRec
                Dim Ob As GraphicsBlock = CadObj.GetObjValue(CType(midps(i), UserPoint).fno, CType(midps(i), UserPoint).fid, Gr)

                ' A loop becomes a shape only if at least one edge lies on an object whose record
                ' type is nonzero. Loops made only of untyped helpers are dropped.
                If Gr.type <> 0 Then ''''这是手动画的线
                    bound = True
                End If

                If Ob Is Nothing Then
                    Continue For
                End If
                If TypeOf Ob Is PolyLineBlock Then
                    lines.Add(LineObj(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt))
                Else
                    Dim Centerpt As PointDouble
                    Centerpt = ComponentMath.GetOriginPtByMbr(Ob.DblMbr)
                    Dim startAng, endAng As Double
                    startAng = 0
                    endAng = 0
                    ' Arc edges keep the source arc's circle. Only the start and end angles are
                    ' recomputed from the two edge points.
                    LayerObjectClass.GetBegEndPtAngle(CType(midps(i - 1), UserPoint).Pt, CType(midps(i), UserPoint).Pt, CType(Ob, ArcBlock), startAng, endAng)
                    lines.Add(ArcObj(Centerpt, ComponentMath.GetRadiusByMbr(Ob.DblMbr), startAng, endAng))
                End If

            End If
        Next
        If bound = False Then Exit Sub
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim GrapRec As New GraphyRec
        status = LayParamClass.ApendLayParam()
        GrapRec.fid = ProjFid.NextVal()
        GrapRec.type = type
        GrapRec.status = status
        GrapRec.caption = DBOperationClass.GetNameByType(GrapRec.type)

        ' The union is created with the type's pen code and 0 as the second pen. The label is then
        ' placed at the location computed from the created union.
        Dim retObj As UnionBlock = AddUnion(RealSKFSCNO, GrapRec, CadObj, lines, penCode, 0)
        Dim retPt As PointDouble = GetLabLoction(retObj)
        AddFont(RealSKFSFCNO, GrapRec, CadObj, retPt, retPt, penCode)

    End Sub
    Private Sub CreateDBFS(ByRef AreaObjs() As GraphicsBlock)
        ' Draws every object of the two layers it reads onto the temporary layer, then turns each
        ' outermost loop found there into a union block the same way ApendSKFS does, but without
        ' the typed-edge check. If there are no loops, it clears the selection and leaves AreaObjs
        ' as Nothing.
        Dim break As GirderBreakClass = New GirderBreakClass
        break.CadObj = CadObj
        break.fno = GetRealCNO(BaseComponet.TCNO)

        Dim MjFids() As Integer = Nothing
        Dim MtCNO As Integer = GetRealCNO(LayMTJClass.MTCNO)
        CadObj.GetAllObjs(MtCNO, MjFids)
        If MjFids IsNot Nothing Then
            For i As Integer = 0 To MjFids.Length - 1
                Dim Ob As GraphicsBlock = CadObj.GetObjValue(MtCNO, MjFids(i))
                If Ob Is Nothing Then Continue For
                If TypeOf Ob Is PolyLineBlock Then
                    Dim ps() As PointDouble = CType(Ob, PolyLineBlock).ps
                    If ps Is Nothing Then Continue For
                    For j As Integer = 0 To ps.Length - 2
                        break.DrawLine(ps(j), ps(j + 1), 0)
                    Next
                    ' Polylines are closed back to their first point before moving on.
                    break.DrawLine(ps(ps.Length - 1), ps(0), 0)
                ElseIf TypeOf Ob Is UnionBlock Then
                    For Each OB1 As Object In CType(Ob, UnionBlock).data
                        If TypeOf OB1 Is PolyLineBlock Then
                            Dim BegPt As New PointDouble
                            Dim EndPt As New PointDouble
                            ' Inside union blocks, only the begin and end points of each polyline
                            ' part are used, so a part is drawn as one straight segment.
                            CType(OB1, PolyLineBlock).GetBegEndPoint(BegPt, EndPt)
                            break.DrawLine(BegPt, EndPt, 0)
                        ElseIf TypeOf OB1 Is ArcBlock Then
                            Dim Centerpt As PointDouble
                            Dim Radius As Double
                            Dim startAng, endAng As Double
                            Centerpt = ComponentMath.GetOriginPtByMbr(CType(OB1, ArcBlock).DblMbr)
                            Radius = ComponentMath.GetRadiusByMbr(CType(OB1, ArcBlock).DblMbr)
                            endAng = 360 - CType(OB1, ArcBlock).EndAng
                            startAng = 360 - CType(OB1, ArcBlock).StartAng
                            break.DrawArc(Centerpt, Radius, endAng, startAng, 0)
                        End If
                    Next
                End If
            Next
        End If

        Dim CtFids() As Integer = Nothing
        Dim CtCNO As Integer = Me.GetRealCNO(DJCTClass.CTCNO)
        CadObj.GetAllObjs(CtCNO, CtFids)
        If CtFids IsNot Nothing Then
            For i As Integer = 0 To CtFids.Length - 1
                Dim Ob As GraphicsBlock = CadObj.GetObjValue(CtCNO, CtFids(i))
                If Ob Is Nothing Then Continue For
                If TypeOf Ob Is PolyLineBlock Then
                    Dim ps() As PointDouble = CType(Ob, PolyLineBlock).ps
                    If ps Is Nothing Then Continue For
                    For j As Integer = 0 To ps.Length - 2
                        break.DrawLine(ps(j), ps(j + 1), 0)
                    Next
                    break.DrawLine(ps(ps.Length - 1), ps(0), 0)
                ElseIf TypeOf Ob Is UnionBlock Then
                    For Each OB1 As Object In CType(Ob, UnionBlock).data
                        If TypeOf OB1 Is PolyLineBlock Then
                            Dim BegPt As New PointDouble
                            Dim EndPt As New PointDouble
                            CType(OB1, PolyLineBlock).GetBegEndPoint(BegPt, EndPt)
                            break.DrawLine(BegPt, EndPt, 0)
                        ElseIf TypeOf OB1 Is ArcBlock Then
                            Dim Centerpt As PointDouble
                            Dim Radius As Double
                            Dim startAng, endAng As Double
                            Centerpt = ComponentMath.GetOriginPtByMbr(CType(OB1, ArcBlock).DblMbr)
                            Radius = ComponentMath.GetRadiusByMbr(CType(OB1, ArcBlock).DblMbr)
                            endAng = 360 - CType(OB1, ArcBlock).EndAng
                            startAng = 360 - CType(OB1, ArcBlock).StartAng
                            break.DrawArc(Centerpt, Radius, endAng, startAng, 0)
                        End If
                    Next
                End If

            Next
        End If
        Dim clo As New CloseClass
        Dim nRecords() As Collection = Nothing
        Dim tempPt() As Collection = Nothing
        clo.CalParam(CadObj, GetRealCNO(BaseComponet.TCNO))
        ' Only the outermost closed loops are taken from the temporary layer.
        clo.GetMaxCloseArea(CadObj, nRecords, tempPt)
        If nRecords Is Nothing OrElse nRecords.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        Dim Unions(nRecords.Length - 1) As UnionBlock
        For i As Integer = 0 To nRecords.Length - 1
            Dim testCol As New Collection
            ' As in ApendSKFS, item 1 is skipped and each item is joined to the one before it to
            ' make an edge.
            For j As Integer = 2 To nRecords(i).Count
                Dim p As UserPoint = nRecords(i)(j)
                If p.fid = -1 Then
                    testCol.Add(LineObj(CType(nRecords(i)(j - 1), UserPoint).Pt, CType(nRecords(i)(j), UserPoint).Pt))
                Else
                    Dim Ob As GraphicsBlock = CadObj.GetObjValue(CType(nRecords(i)(j), UserPoint).fno, CType(nRecords(i)(j), UserPoint).fid)
                    If Ob Is Nothing Then
                        Continue For
                    End If
                    If TypeOf Ob Is PolyLineBlock Then
                        testCol.Add(LineObj(CType(nRecords(i)(j - 1), UserPoint).Pt, CType(nRecords(i)(j), UserPoint).Pt))
                    Else
                        Dim Centerpt As PointDouble
                        Centerpt = ComponentMath.GetOriginPtByMbr(Ob.DblMbr)
                        Dim startAng, endAng As Double
                        startAng = 0
                        endAng = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(nRecords(i)(j - 1), UserPoint).Pt, CType(nRecords(i)(j), UserPoint).Pt, CType(Ob, ArcBlock), startAng, endAng)
                        testCol.Add(ArcObj(Centerpt, ComponentMath.GetRadiusByMbr(Ob.DblMbr), startAng, endAng))
                    End If
                End If
            Next
            ' Each union's data is the edge collection built for that loop, at the same index as
            ' the loop.
            Dim retObj As New UnionBlock
            retObj.data = testCol
            Unions(i) = retObj
        Next
        clo = Nothing
        AreaObjs = Unions
    End Sub

End Class
