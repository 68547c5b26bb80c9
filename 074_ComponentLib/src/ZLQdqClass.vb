' Aligns drawing components to a chosen base line. The first left click picks a reference segment,
' which is stretched and drawn as a temporary line. Each later click picks a parallel component
' and shifts it by its perpendicular distance from that line. BaseLine and BaseLinePs carry the
' chosen line between clicks, and count tells a right click whether anything was clicked since the
' last restart. GetBaseLine supplies the nearest segment in both phases, and OffCom hands the move
' to wall, strip-foundation, sill or generic area-copy code depending on the component's class.
Imports CadLib, Func
'''<summary>
'''构件:ZLQdqClass--构件对齐
'''</summary>
Public Class ZLQdqClass
    Inherits BaseComponet
    ''' <summary>
    ''' True while waiting for the base line; False once BaseLinePs holds it and clicks pick
    ''' components to move.
    ''' </summary>
    Private BaseLine As Boolean = True
    '基本轴线
    Private BaseLinePs(1) As PointDouble
    ''' <summary>
    ''' Set to 1 by any left click and back to 0 by a right click that restarts picking.
    ''' </summary>
    Private count As Integer = 0
    '初始化
    Public Overrides Sub Init()
        '创建临时图层,用于展示绘图的临时成果
        InitLayer("临时图层")
        SetInitState()
    End Sub
    '组件结束(重置一下)
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    '按键消息
    Public Overrides Sub KeyPress(ByVal key As Integer)
        '删除临时信息
        DeleteTempDrawing()
        ResetState()
        CadObj.Repaint(1)
    End Sub

    '右键点击
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click after clicks drops the base line and restarts picking; a right click with
        ' no click since then goes through KeyPress, which calls ResetState.
        If count = 0 Then
            KeyPress(0)
        Else
            count = 0
            DeleteTempDrawing()
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    '左键点击
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        count = 1
        If BaseLine Then
            '选择基准线
            Dim StartPt As PointDouble = CadObj.TraceReal(0)
            CadObj.ResetTracePS()
            CadObj.GetSelectedObj()
            ' An empty selection returns without clearing anything, so the state stays as it was.
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then Return
            ' On success BaseLinePs holds the extended segment, and later clicks pick the
            ' components to move.
            If GetBaseLine(CadObj.SelectFno, CadObj.SelectFid, StartPt, BaseLinePs) Then
                BaseLine = False
                '绘制"基准线"
                DrawBaseLine(BaseLinePs(0), BaseLinePs(1))
                CadObj.ClearSelected(True)
                CadObj.Repaint(1)
                CadObj.SetTipInfo(TipType.去括号, "请选择要偏移的构件", "")
                Return
            Else
                CadObj.ClearSelected(True)
            End If
        Else
            Dim StartPt As PointDouble = CadObj.TraceReal(0)
            CadObj.ResetTracePS()
            CadObj.GetSelectedObj()
            If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then Return
            Dim fno As Integer = 0, fid As Integer = 0, Ps() As PointDouble = Nothing
            If GetBaseLine(CadObj.SelectFno, CadObj.SelectFid, StartPt, Ps, fno, fid) Then
                ' Only segments parallel to the base line are moved; anything else falls through
                ' to the clearing code below.
                If ComponentMath.IsParallel(BaseLinePs(0), BaseLinePs(1), Ps(0), Ps(1)) Then
                    ' Ps lie on the extended segment, which is still the same line, so this
                    ' distance is the gap between the two lines. Example: with the base line on
                    ' y=0 and the component segment on y=300, OffLen is 300, and the foot of the
                    ' perpendicular from Ps(0) lies on y=0, so deslineAngle points from the base
                    ' line toward the component.
                    Dim OffLen As Double = ComponentMath.GetPtToLine(BaseLinePs(0), BaseLinePs(1), Ps(0))
                    Dim deslineAngle As Double = ComponentMath.GetLineAngle(ComponentMath.NormalLineInterSect(Ps(0), BaseLinePs(0), BaseLinePs(1)), Ps(0))
                    ' outPt lies 10000 from BaseLinePs(0) along that direction; only the wall and
                    ' strip-foundation branches of OffCom receive it.
                    Dim outPt As PointDouble = ComponentMath.GetExtendPt(BaseLinePs(0), deslineAngle, 10000)
                    CadObj.NewStep()
                    '偏移构件
                    OffCom(fno, fid, OffLen, outPt, deslineAngle)
                    CadObj.ClearSelected(True)
                    CadObj.Repaint(1)
                    CadObj.SetTipInfo(TipType.去括号, "请选择要偏移的构件", "")
                    Return
                End If
            End If
        End If
        ' Reached when the pick failed or the segment was not parallel; the selection is dropped
        ' and the current phase is kept.
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' 组件初始状态
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.去括号, "请选择要对齐的目标", "")
        Dim Fnos() As Integer = Nothing
        ' Selection is limited to the layers of the current paper when any are found, and CNOArry
        ' is then applied in a second SetTool call.
        PaperClass.GetFnosBylayerfrom(PaperClass.Getlayerfrom(CadObj.CurPaper), Fnos)
        If Fnos Is Nothing Then
            CadObj.SetTool(ToolInfo.SelectMode, Nothing, True)
        Else
            CadObj.SetTool(ToolInfo.SelectMode, Fnos, True)
        End If
        CadObj.SetTool(ToolInfo.SelectMode, CNOArry, True)
        CadObj.SetCursor(CursorType.选择)
        BaseLine = True
        ' ReDim gives empty points, so no earlier base line survives a restart.
        ReDim BaseLinePs(1)
    End Sub
    ''' <summary>
    ''' 对齐构件
    ''' </summary>
    ''' <param name="fno">构件层号</param>
    ''' <param name="fid">构件ID</param>
    ''' <param name="OffLen">偏移量</param>
    ''' <param name="outPt">偏移点</param>
    ''' <param name="Angle">旋转角度</param>
    Private Sub OffCom(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLen As Double, ByVal outPt As PointDouble, ByVal Angle As Double)
        Dim rec As New GraphyRec
        ' A component without a record is left untouched.
        If Not CadObj.GetRecByfid(fno, fid, rec) Then Return
        Dim ClassName As String = DBOperationClass.GetClassTypeName(rec.type)
        ' Walls and strip foundations go to their own offset routines, with the layer number
        ' mapped to their category; other foundation and beam subtypes fall through to the generic
        ' area copy at the end.
        If ClassName = "墙,栏板(杆)" Then
            Dim objWall As New WallOffClass
            objWall.CadObj = Me.CadObj
            fno = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
            objWall.OffWall(fno, fid, OffLen, outPt)
            Return
        ElseIf ClassName = "基础" Then
            Dim curName As String = DBOperationClass.GetClassName(rec.type)
            If curName = "砼条基(桩承台)" Then
                Dim TTjClass As New DrawTTJClass
                TTjClass.CadObj = Me.CadObj
                fno = LayerObjectClass.Swalefno(fno, BaseComponet.TCNO)
                TTjClass.OffTTJ(fno, fid, OffLen, outPt)
                Return
            End If
        ElseIf ClassName = "圈,反,过梁" Then
            Dim curName As String = DBOperationClass.GetClassName(rec.type)
            If curName = "窗台" Then
                fno = LayerObjectClass.Swalefno(fno, QFGGirderClass.QFGLCNO)
                ' A sill is rebuilt under a new fid. The layer parameters are edited first and the
                ' returned status is stored on the record, then layers fno to fno+2 are added
                ' again.
                Dim NewFid As Integer = ProjFid.NextVal
                Dim Status As Integer = LayParamClass.EditLayParam(CadObj, fno, fid, OffLen, Angle)
                rec.status = Status
                rec.fid = NewFid
                Dim moveobj As GraphicsBlock = Nothing
                Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
                If obj IsNot Nothing Then
                    ' The object on the base layer is added unchanged; only fno+1 and fno+2 go
                    ' through GetMoveObj with the offset and angle.
                    AddGraphy(CadObj, obj, fno, rec)
                End If
                obj = CadObj.GetObjValue(fno + 1, fid)
                If obj IsNot Nothing Then
                    LayerObjectClass.GetMoveObj(obj, OffLen, Angle, moveobj)
                    AddGraphy(CadObj, moveobj, fno + 1, rec)
                End If
                obj = CadObj.GetObjValue(fno + 2, fid)
                If obj IsNot Nothing Then
                    LayerObjectClass.GetMoveObj(obj, OffLen, Angle, moveobj)
                    AddGraphy(CadObj, moveobj, fno + 2, rec)
                End If
                ' The old fid is deleted on all three layers only after the new objects have been
                ' added.
                CadObj.DeleteObject(fno, fid)
                CadObj.DeleteObject(fno + 1, fid)
                CadObj.DeleteObject(fno + 2, fid)
                Return
            End If
        End If
        Dim fnos(0) As Integer
        fnos(0) = fno
        Dim fids(0) As Integer
        fids(0) = fid
        Dim selectfnofids As Collection = Nothing
        Dim curfnos() As Integer = Nothing
        ' The single component is grouped by layer into selectfnofids, keyed by the layer number
        ' as a string; curfnos(0) is the first group's key.
        AddSelectfnofids(fnos, fids, selectfnofids, curfnos, False)
        If curfnos Is Nothing Then Return
        fnos = selectfnofids(CStr(curfnos(0)))
        If fnos Is Nothing Then Return
        ' The group is copied by OffLen along Angle, then the same objects are deleted, so the
        ' component remains only at its shifted place.
        AreaCopyClass.AreaCopy(CadObj, fnos, curfnos(0), OffLen, Angle)
        MoveCPTClass.DeleteObj(CadObj, fnos, curfnos(0))
    End Sub
    ''' <summary>
    ''' Returns the selected segment nearest to pt, extended 5000 at both ends, and passes its
    ''' owner's layer and id back through fno and fid; fnos and fids are read as parallel arrays.
    ''' </summary>
    Private Function GetBaseLine(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal pt As PointDouble, ByRef Ps() As PointDouble, Optional ByRef fno As Integer = 0, Optional ByRef fid As Integer = 0) As Boolean
        Ps = Nothing
        If fids Is Nothing Then Return False
        Dim MinDis As Double = Double.MaxValue
        For i As Integer = 0 To fids.Length - 1
            Dim obj As GraphicsBlock = CadObj.GetObjValue(fnos(i), fids(i))
            If obj Is Nothing Then Continue For
            If TypeOf obj Is PolyLineBlock Then
                Dim linp As PolyLineBlock = obj
                ' Each pair of consecutive points is one segment; the strict less-than keeps the
                ' first of equally near segments.
                For j As Integer = 0 To linp.ps.Length - 2
                    Dim Dis As Double = ComponentMath.GetPtToLine(linp.ps(j), linp.ps(j + 1), pt)
                    If Dis < MinDis Then
                        ReDim Ps(1)
                        Ps(0) = linp.ps(j)
                        Ps(1) = linp.ps(j + 1)
                        Dim lineAngle As Double = ComponentMath.GetLineAngle(Ps(0), Ps(1))
                        ' Ps(0) is extended from Ps(1), then Ps(1) from the updated Ps(0), each by
                        ' 5000.
                        Ps(0) = ComponentMath.GetExtendPt(Ps(1), Ps(0), 5000)
                        Ps(1) = ComponentMath.GetExtendPt(Ps(0), Ps(1), 5000)
                        MinDis = Dis
                        fno = fnos(i)
                        fid = fids(i)
                    End If
                Next
            ElseIf TypeOf obj Is UnionBlock Then
                Dim ubck As UnionBlock = CType(obj, UnionBlock)
                ' data is a one-based collection; for each polyline member only its first two
                ' points are tested.
                For j As Integer = 1 To ubck.data.Count
                    If TypeOf ubck.data(j) Is PolyLineBlock Then
                        Dim linep As PolyLineBlock = ubck.data(j)
                        Dim Dis As Double = ComponentMath.GetPtToLine(linep.ps(0), linep.ps(1), pt)
                        If Dis < MinDis Then
                            ReDim Ps(1)
                            Ps(0) = linep.ps(0)
                            Ps(1) = linep.ps(1)
                            Dim lineAngle As Double = ComponentMath.GetLineAngle(Ps(0), Ps(1))
                            Ps(0) = ComponentMath.GetExtendPt(Ps(1), Ps(0), 5000)
                            Ps(1) = ComponentMath.GetExtendPt(Ps(0), Ps(1), 5000)
                            MinDis = Dis
                            fno = fnos(i)
                            fid = fids(i)
                        End If
                    End If
                Next
            Else
                ' Any selected object that is neither a polyline nor a union makes the whole pick
                ' fail, even if a segment was already found.
                Return False
            End If
        Next
        ' Ps stays Nothing when no segment was tested, for example when every object is missing or
        ' every polyline has fewer than two points.
        If Ps Is Nothing Then Return False
        Return True
    End Function
    Private Sub DrawBaseLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim Rec As New GraphyRec
        Rec.fid = ProjFid.NextVal
        ' The temporary base line gets a new fid and is drawn on the real layer for TCNO.
        AddLine(GetRealCNO(BaseComponet.TCNO), Rec, pt1, pt2, 0)
    End Sub
End Class
