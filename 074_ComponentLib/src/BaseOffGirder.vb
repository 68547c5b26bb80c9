''' <summary>
''' Interactive tool that offsets selected foundation girders on layer RealJCLCNO by a distance and
''' then redraws the straight girders that meet them at right angles. It works as a sequence of
''' phases held in shared fields. While SelectFlag is true, left clicks add to the selection and a
''' right click ends it. The distance then comes either from typed text (TextEnter) or from two left
''' clicks, and either way DirecFlag is set. The next left click supplies the side point: for each
''' filtered girder, CurGirChange adjusts the neighbours first, then OffGirder draws the moved
''' girder and deletes the original. SetInitState starts the cycle and restarts it afterwards.
''' </summary>
Public Class BaseOffGirder
    Inherits DrawJCLClass

    ''' <summary>
    ''' Distance applied to every girder in one operation; it is set from typed text or from the
    ''' length between two traced points.
    ''' </summary>
    Dim OffLength As Double = 0 '偏移值
    ''' <summary>
    ''' True during the selection phase; RightClick clears it once something is selected.
    ''' </summary>
    Dim SelectFlag As Boolean = True '选择梁标志
    ''' <summary>
    ''' True once the distance is known, so the next left click is taken as the side point and
    ''' applies the offset.
    ''' </summary>
    Dim DirecFlag As Boolean = False '偏移梁方向标志
    ''' <summary>
    ''' Used only by the two-click distance path: 0 before the first point, 1 after it.
    ''' </summary>
    Dim stepcount As Integer = 0 '步数计数

    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' 初始化，设置提示信息，选择集,指针
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        ' Puts the tool into the selection phase with fresh flags.
        Call SetInitState()
    End Sub
    ''' <summary>
    ''' 按键
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Every key, whatever its value, goes to ResetState; RightClick also passes 0 here when
        ' nothing is selected.
        Call ResetState()
    End Sub
    ''' <summary>
    ''' 正轴输入
    ''' </summary>
    ''' <param name="Value1">第一个值</param>
    ''' <param name="Value2">第二个值</param>
    ''' <remarks></remarks>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' A typed distance is taken only once. Text that is not a number is ignored.
        If DirecFlag = False Then
            ' On a failed parse Double.TryParse sets OffLength to 0, but DirecFlag stays false, so
            ' a later valid entry or two clicks still set the distance.
            If Not Double.TryParse(Value1, Me.OffLength) Then Exit Sub
            DirecFlag = True
            Call CadObj.SetTipInfo(CadLib.TipType.EnterTip, "请选择方向", "")
            ' From here a left click is read as the side point, not as a distance point.
            Call CadObj.SetTool(CadLib.ToolInfo.SingleSelect, Nothing, True)
            Call CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' 右键
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        ' A right click only ends selection; in later phases it does nothing.
        If SelectFlag = False Then Exit Sub

        ' With at least one girder selected, the tool switches to input mode and asks for the
        ' distance, with "0" as the default.
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            Call CadObj.SetTipInfo(CadLib.TipType.InputTip, "请选择偏移的距离", "0")
            SelectFlag = False
            Call CadObj.SetTool(CadLib.ToolInfo.Input, Nothing, True)
        Else
            Call KeyPress(0)
        End If
    End Sub
    ''' <summary>
    ''' 左键
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim i As Integer
        Dim tmprec As CadLib.GraphyRec
        Dim FidArry() As Integer = Nothing

        If SelectFlag = True Then
            ' In the selection phase each left click picks an object and adds it to the selection;
            ' no offset happens.
            Call CadObj.GetSelectedObj()
            Call AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
            Exit Sub
        End If

        If DirecFlag = False Then
            ' The first click only changes the prompt; the second takes the distance between the
            ' first two traced points, e.g. (0,0) and (300,400) give 500.
            If stepcount = 0 Then
                Call CadObj.SetTipInfo(CadLib.TipType.EnterTip, "下一点", "")
                stepcount = 1
            Else
                DirecFlag = True
                Me.OffLength = Func.ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
                Call CadObj.SetTipInfo(CadLib.TipType.EnterTip, "请选择方向", "")
                Call CadObj.SetTool(CadLib.ToolInfo.SingleSelect, Nothing, True)
            End If
            Exit Sub
        End If
        ' Only the ids left in FidArry are edited; if none remain, the state is still reset below.
        Call Me.FilterFid(CadObj.SelectFid, FidArry) '过滤曲梁

        If FidArry IsNot Nothing AndAlso FidArry.Length > 0 Then
            ' Called once before the loop, so the whole batch of girder edits is made after a
            ' single NewStep.
            Call CadObj.NewStep()
            For i = 0 To FidArry.Length - 1
                tmprec = New CadLib.GraphyRec
                Call CadObj.GetRecByfid(RealJCLCNO, FidArry(i), tmprec) '得到梁图层记录
                ' Must run before OffGirder, because CurGirChange reads the original girder's
                ' endpoints and OffGirder deletes that girder at its end.
                Call Me.CurGirChange(RealJCLCNO, FidArry(i), Me.OffLength, CadObj.TraceReal(0))
                ' The first traced point is the side point for both calls, and tmprec.type keeps
                ' the girder's original type.
                Call OffGirder(RealJCLCNO, FidArry(i), Me.OffLength, CadObj.TraceReal(0), tmprec.type)
            Next
        End If
        ' After applying the offset the tool returns to selection, so it can be used again without
        ' restarting.
        Call SetInitState()
        Call CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' 偏移梁
    ''' </summary>
    ''' <param name="fno">操作的图层号</param>
    ''' <param name="fid">操作的对象号</param>
    ''' <param name="OffLength">偏移长度</param>
    ''' <param name="outpt">用户点取的点</param>
    ''' <remarks></remarks>
    Sub OffGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As CadLib.PointDouble, ByVal type As Integer)
        Dim GraphObj As CadLib.GraphicsBlock
        Dim Girder As CadLib.PolyLineBlock
        Dim ArcGirder As CadLib.ArcBlock
        Dim tmpSpt As CadLib.PointDouble
        Dim tmpEpt As CadLib.PointDouble
        Dim Radius As Double
        Dim OriginPt As CadLib.PointDouble
        Dim W As Integer

        GraphObj = CadObj.GetObjValue(fno, fid)
        If GraphObj Is Nothing Then Exit Sub

        ' For a straight girder only ps(0) and ps(1) are used; the endpoints as left after
        ' GetLinePoint are drawn as the new girder.
        If TypeOf GraphObj Is CadLib.PolyLineBlock Then
            Girder = GraphObj
            tmpSpt = Girder.ps(0)
            tmpEpt = Girder.ps(1)
            Call Func.ComponentMath.GetLinePoint(tmpSpt, tmpEpt, OffLength, outpt)
            Call DrawGirder(tmpSpt, tmpEpt, type)
        Else
            ' Any object that is not a polyline is handled as an arc, and its centre and radius
            ' are derived from its bounding rectangle.
            ArcGirder = GraphObj
            OriginPt = Func.ComponentMath.GetOriginPtByMbr(GraphObj.DblMbr)
            Radius = Func.ComponentMath.GetRadiusByMbr(GraphObj.DblMbr)
            ' Width comes from the current type, not from the selected girder, and half of it is
            ' passed on; Integer / gives a Double, so 301 gives 150.5.
            W = GetGirderWidth(Func.DBOperationClass.GetPubId(GetCurType()))
            ' The side decides the sign: with radius 5000 and offset 300, a point 5200 from the
            ' centre gives 5300 and a point 4800 away gives 4700. Angles are passed as 360 minus
            ' End and Start, so 30..90 becomes 270..330.
            If Func.ComponentMath.CalcDistance(OriginPt, outpt) > Radius Then
                Call ApendArcGirder(OriginPt, Radius + OffLength, 360 - ArcGirder.EndAng, 360 - ArcGirder.StartAng, W / 2, type)
            Else
                Call ApendArcGirder(OriginPt, Radius - OffLength, 360 - ArcGirder.EndAng, 360 - ArcGirder.StartAng, W / 2, type)
            End If
        End If
        ' The original is deleted only after its replacement is drawn, and also after CurGirChange
        ' has read it.
        Call Delete(fno, fid)
    End Sub
    ''' <summary>
    ''' 设置初始化状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitState()

        Call CadObj.SetTipInfo(CadLib.TipType.EnterTip, "请选择基础梁", "")
        ' Selection is limited to these three girder layers.
        ReDim CNOArry(2)
        CNOArry(0) = RealJCLCNO
        CNOArry(1) = RealJCLCNO1
        CNOArry(2) = RealJCLFCNO
        Call CadObj.SetTool(CadLib.ToolInfo.DynSelect, CNOArry, True)
        Call CadObj.SetCursor(CadLib.CursorType.ARROW)
        Call CadObj.ResetTracePS()
        Call CadObj.ClearSelected(True)
        Call CadObj.Repaint(1)
        ' The flags are reset last, together with the prompt, tool, traces and selection above,
        ' which puts every phase back to its start.
        DirecFlag = False
        SelectFlag = True
        stepcount = 0
    End Sub
    ''' <summary>
    ''' 得到被偏梁与当前梁相临的梁，并进行更新操作
    ''' </summary>
    ''' <param name="gfno">梁层号</param>
    ''' <param name="gfid">梁对象号</param>
    ''' <param name="OffLength">偏移值</param>
    ''' <remarks></remarks>
    Private Sub CurGirChange(ByVal gfno As Integer, ByVal gfid As Integer, ByVal OffLength As Double, ByVal outpt As CadLib.PointDouble)
        Dim GraphObj As CadLib.GraphicsBlock
        Dim PolyLineCADObj As CadLib.PolyLineBlock
        Dim i As Integer
        Dim tmprec As CadLib.GraphyRec
        Dim tmpCadObj As CadLib.GraphicsBlock
        Dim tmpPolyLineCADObj As CadLib.PolyLineBlock
        Dim GirderIndex As Integer '被更新梁端点索引值
        Dim tmppt As CadLib.PointDouble
        Dim tmppt1 As CadLib.PointDouble
        Dim normalpt As CadLib.PointDouble
        Dim ChangeGirFid() As Integer = Nothing

        Call GetOffGirCurGir(gfno, gfid, ChangeGirFid)
        ' GetOffGirCurGir leaves the array as Nothing when no neighbour is found, so there is
        ' nothing to adjust.
        If ChangeGirFid Is Nothing Then Exit Sub
        GraphObj = CadObj.GetObjValue(gfno, gfid)

        ' Neighbours are adjusted only around a straight girder; an arc girder leaves them
        ' unchanged.
        If TypeOf GraphObj Is CadLib.PolyLineBlock Then '线段
            PolyLineCADObj = GraphObj
            For i = 0 To ChangeGirFid.Length - 1
                tmprec = New CadLib.GraphyRec
                tmpCadObj = CadObj.GetObjValue(gfno, ChangeGirFid(i), tmprec)
                ' A missing neighbour ends the whole loop, so the neighbours after it are not
                ' adjusted.
                If tmpCadObj Is Nothing Then Exit Sub
                If TypeOf tmpCadObj Is CadLib.PolyLineBlock Then '线段
                    ' The neighbour is deleted and then redrawn with its touching end moved,
                    ' keeping its record type.
                    Call Delete(gfno, ChangeGirFid(i))
                    tmpPolyLineCADObj = tmpCadObj
                    ' The index marks which of the neighbour's ends lies on the offset girder;
                    ' that end is the one moved.
                    If Func.ComponentMath.IsOnSect(tmpPolyLineCADObj.ps(0), PolyLineCADObj.ps(0), PolyLineCADObj.ps(1)) Then '在直线上
                        GirderIndex = 0
                    Else
                        GirderIndex = 1
                    End If

                    tmppt = tmpPolyLineCADObj.ps(0)
                    tmppt1 = tmpPolyLineCADObj.ps(1)
                    normalpt = Func.ComponentMath.NormalLineInterSect(outpt, tmppt, tmppt1)
                    ' If the side point projects onto the neighbour's own span, the girder is
                    ' moving toward the neighbour's body and the touching end gets −OffLength;
                    ' otherwise it gets +OffLength. For a neighbour (0,0)-(0,1000) touching at
                    ' (0,0), a pick at (500,300) projects to (0,300) and takes the negative
                    ' branch.
                    If Func.ComponentMath.IsOnSect(normalpt, tmppt, tmppt1) Then '法向与梁相交
                        If GirderIndex = 0 Then
                            tmppt = Func.ComponentMath.GetExtendPt(tmppt1, tmppt, -OffLength)
                        Else
                            tmppt1 = Func.ComponentMath.GetExtendPt(tmppt, tmppt1, -OffLength)
                        End If

                    Else
                        If GirderIndex = 0 Then
                            tmppt = Func.ComponentMath.GetExtendPt(tmppt1, tmppt, OffLength)
                        Else
                            tmppt1 = Func.ComponentMath.GetExtendPt(tmppt, tmppt1, OffLength)
                        End If
                    End If
                    Call DrawGirder(tmppt, tmppt1, tmprec.type)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 得到与被偏移梁相邻的梁号
    ''' </summary>
    ''' <param name="curGfno">被偏梁图层号</param>
    ''' <param name="curGfid">被偏梁对象号</param>
    ''' <param name="temGfid">相邻梁号</param>
    ''' <remarks></remarks>
    Private Sub GetOffGirCurGir(ByVal curGfno As Integer, ByVal curGfid As Integer, ByRef temGfid() As Integer)
        Dim GraphObj As CadLib.GraphicsBlock
        Dim tmpCadObj As CadLib.GraphicsBlock
        Dim PolyLineCadObj As CadLib.PolyLineBlock
        Dim tmpPolyLineCadObj As CadLib.PolyLineBlock
        Dim tmpMbr As CadLib.MBRDoubleVar
        Dim tmpFid() As Integer = Nothing
        Dim i As Integer
        Dim Angle1 As Double
        Dim Angle2 As Double

        GraphObj = CadObj.GetObjValue(curGfno, curGfid)
        If GraphObj Is Nothing Then Exit Sub
        If TypeOf GraphObj Is CadLib.PolyLineBlock Then
            PolyLineCadObj = GraphObj
            tmpMbr = CType(GraphObj, CadLib.PolyLineBlock).DblMbr

            Dim xmin As Integer
            Dim ymin As Integer
            Dim xmax As Integer
            Dim ymax As Integer

            ' Math.Round rounds halves to even, so an XMin of 10.5 becomes 10 and 11.5 becomes 12
            ' before the layer query.
            xmin = System.Math.Round(tmpMbr.XMin)
            ymin = System.Math.Round(tmpMbr.YMin)
            xmax = System.Math.Round(tmpMbr.XMax)
            ymax = System.Math.Round(tmpMbr.YMax)

            Call CadObj.GetLayerObj(curGfno, xmin, ymin, xmax, ymax, tmpFid, True)
            If tmpFid Is Nothing Then Exit Sub
            For i = 0 To tmpFid.Length - 1
                ' The girder itself is skipped; non-polyline objects in the rectangle are never
                ' collected.
                If tmpFid(i) <> curGfid Then
                    tmpCadObj = CadObj.GetObjValue(curGfno, tmpFid(i))
                    If TypeOf tmpCadObj Is CadLib.PolyLineBlock Then
                        tmpPolyLineCadObj = tmpCadObj
                        ' A candidate counts only if one of its endpoints lies on the offset
                        ' girder's segment, and ps(0) is tested before ps(1).
                        If Func.ComponentMath.IsOnSect(tmpPolyLineCadObj.ps(0), PolyLineCadObj.ps(0), PolyLineCadObj.ps(1)) Then
                            Angle1 = Func.ComponentMath.GetConnerAngle(tmpPolyLineCadObj.ps(1), PolyLineCadObj.ps(0), tmpPolyLineCadObj.ps(0))
                            Angle2 = Func.ComponentMath.GetConnerAngle(tmpPolyLineCadObj.ps(1), PolyLineCadObj.ps(1), tmpPolyLineCadObj.ps(0))
                            ' The angles are compared exactly, so a neighbour is kept only when
                            ' GetConnerAngle returns exactly 90 or 270 for either end of the
                            ' offset girder.
                            If Angle1 = 90 Or Angle1 = 270 Or Angle2 = 90 Or Angle2 = 270 Then
                                If temGfid Is Nothing Then
                                    ReDim temGfid(0)
                                Else
                                    ' Grows the array by one slot: a length of 2 becomes 3, and
                                    ' the new id goes into index 2.
                                    ReDim Preserve temGfid(temGfid.Length)
                                End If
                                temGfid(temGfid.Length - 1) = tmpFid(i)
                            End If
                        Else
                            ' Checked only when ps(0) is not on the segment, so a neighbour is
                            ' added at most once.
                            If Func.ComponentMath.IsOnSect(tmpPolyLineCadObj.ps(1), PolyLineCadObj.ps(0), PolyLineCadObj.ps(1)) Then
                                Angle1 = Func.ComponentMath.GetConnerAngle(tmpPolyLineCadObj.ps(0), PolyLineCadObj.ps(0), tmpPolyLineCadObj.ps(1))
                                Angle2 = Func.ComponentMath.GetConnerAngle(tmpPolyLineCadObj.ps(0), PolyLineCadObj.ps(1), tmpPolyLineCadObj.ps(1))
                                If Angle1 = 90 Or Angle1 = 270 Or Angle2 = 90 Or Angle2 = 270 Then
                                    If temGfid Is Nothing Then
                                        ReDim temGfid(0)
                                    Else
                                        ReDim Preserve temGfid(temGfid.Length)
                                    End If
                                    temGfid(temGfid.Length - 1) = tmpFid(i)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 离开
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Leave()
        ' Temporary drawing and state are cleared before the repaint, so the screen is redrawn
        ' after both; GirderAttribute is closed together with the tool.
        Call DeleteTempDrawing()
        Call ClearState()
        Call CadObj.Repaint(1)
        GirderAttribute.Close()
    End Sub
End Class
