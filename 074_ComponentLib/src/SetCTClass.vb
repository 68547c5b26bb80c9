' Runs an interactive CAD tool, built on the girder tool base class, that places components from
' selected door and window openings onto the QFGL layers. A left click at step 0 selects openings
' and, when exactly one is picked, stores its line or arc in LockLine or LockArc. A right click
' moves stepcount to 1 and turns on MouseMove, which draws a live preview on the side chosen by
' EnsurDirection. A second left click builds and appends a component for each qualifying opening
' and then calls SetInitState to go back to step 0. RedrawCTGZ rebuilds existing components when
' the single-side bearing length (单边搁置长度) changes, and IsCTRepeat tests whether a wall already
' carries a component whose height range overlaps.
Imports CadLib
Imports Func
Imports System.Drawing

Public Class SetCTClass
    Inherits QFGGirderClass
    ''' <summary>
    ''' Set only during step 1 (direction picking). MouseMove draws a preview only while this is
    ''' True.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    ''' <summary>
    ''' Ends of the single selected straight opening, each moved by the bearing length at step 0.
    ''' Nothing means no line is locked, either because several openings were selected or because
    ''' the opening is an arc.
    ''' </summary>
    Private LockLine() As PointDouble = Nothing
    ''' <summary>
    ''' Centre, radius and mirrored start/end angles of the single selected arc opening, taken at
    ''' step 0.
    ''' </summary>
    Private LockArc As ArcShape = Nothing
    ''' <summary>
    ''' Layer number and object id of the locked opening. MouseMove passes them to GetCTps and
    ''' GetArcCtps.
    ''' </summary>
    Private LockFno As Integer
    Private LockFid As Integer
    ''' <summary>
    ''' Last side result from EnsurDirection: 1 or -1. It is set to 1 when no single opening is
    ''' locked.
    ''' </summary>
    Dim flag As Integer = 1
    ''' <summary>
    ''' Interaction step: 0 means the openings are being selected, 1 means the direction is being
    ''' picked. Only RightClick moves it to 1, and only SetInitState puts it back to 0.
    ''' </summary>
    Dim stepcount As Integer = 0
    ''' <summary>
    ''' Any key cancels the tool through the base ResetState. Init and RightClick also use
    ''' KeyPress(0) as their cancel path.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Cancels when there is no current component row. Otherwise it sets up the three beam layers
    ''' (圈,反,过梁) and makes the three QFGL layers visible. SetInitState then replaces CNOArry with
    ''' the door/window layers used for selection.
    ''' </summary>
    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件！")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("圈,反,过梁")
        ReDim CNOArry(2)

        CNOArry(0) = RealQFGLCNO
        CNOArry(1) = RealQFGLCNO1
        CNOArry(2) = RealQFGLFCNO
        LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        SetInitState()
    End Sub
    ''' <summary>
    ''' Deletes the object with the same fid from three consecutive layer numbers, fno, fno+1 and
    ''' fno+2, which are treated as one component.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)

    End Function
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' At step 0, a right click with a non-empty selection moves to step 1, switches to the
    ''' mouse-move tool and shows the "确定方向" (set direction) tip. Every other case, including a
    ''' right click at step 1, cancels through KeyPress(0).
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid IsNot Nothing Then
            If CadObj.SelectFid.Length > 0 Then
                If stepcount = 0 Then
                    stepcount = 1
                    MouseMoveFlag = True
                    CadObj.SetTool(CadLib.ToolInfo.MouseMove, Nothing, True)
                    CadObj.SetTipInfo(TipType.Common, "确定方向", "")
                Else
                    KeyPress(0)
                End If
            Else
                KeyPress(0)
            End If
        Else
            KeyPress(0)
        End If
    End Sub
    ''' <summary>
    ''' Accepts an opening only if its top height is non-zero and not below the border height of the
    ''' current type. Example: border height 2400 and opening top 2100 gives False; top 2700 gives
    ''' True.
    ''' </summary>
    Private Function IsRightCT(ByVal cfno As Integer, ByVal fid As Integer, ByVal floorHeigt As Integer) As Boolean
        Dim curGrapyPT As GraphyRec
        Dim curGrapyHeigh As Integer

        Dim gri As Integer = DBOperationClass.GetGraphytypeByType(GetCurType())
        Dim boderHeigh As Integer
        Dim ret() As Integer = Nothing
        ' Returns False when the map info for the type's public id cannot be read.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), ret)
        If ret Is Nothing = True Then
            Return False
        End If
        ' Graph type 100 takes its border height from the first map-info value. Every other type
        ' takes it from the second.
        If (gri = 100) Then
            boderHeigh = ret(0)
        Else
            boderHeigh = ret(1)
        End If
        curGrapyPT = New GraphyRec

        CadObj.GetRecByfid(cfno, fid, curGrapyPT)
        Dim cBeg As Integer = 0
        Dim cEnd As Integer = 0
        ' Fills cBeg and cEnd with the opening's bottom and top heights for the given floor
        ' height. Only the top value, cEnd, is compared.
        UpDownHeightClass.GetMCDUDHeight(CadObj, cfno, fid, floorHeigt, cBeg, cEnd)
        curGrapyHeigh = cEnd
        If cEnd = 0 Then
            Return False
        End If
        If curGrapyHeigh - boderHeigh >= 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Step 0 records the selection and, for a single opening, its geometry for the preview. Step 1
    ''' builds one component per selected opening, using the click point to choose the side, and
    ''' then resets to step 0.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim wallId As Integer
        Dim wallFno As Integer
        If stepcount = 0 Then
            CadObj.GetSelectedObj()
            Dim retfids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, retfids)
            Dim dSize As Integer = 0
            ' Bearing length for the current type. Any value that is not numeric counts as 0.
            Dim tempstr As String = DBOperationClass.GetInsProperPapram(GetCurType(), "单边搁置长度")
            If IsNumeric(tempstr) Then
                dSize = CInt(tempstr)
            End If
            If IsNumeric(tempstr) Then
                dSize = CInt(tempstr)
            Else
                dSize = 0
            End If
            If retfids IsNot Nothing Then
                If retfids.Length = 1 Then
                    LockFno = GetRealCNO(DoorClass.MCNO)
                    LockFid = retfids(0)
                    Dim g As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
                    If g Is Nothing Then
                        Exit Sub
                    End If
                    If TypeOf g Is PolyLineBlock Then
                        ' The polyline's points are taken and each end is moved by dSize along the
                        ' line. The second call uses the already-moved LockLine(1).
                        ReDim LockLine(1)
                        LockLine = CType(g, PolyLineBlock).ps
                        LockLine(1) = ComponentMath.GetExtendPt(LockLine(0), LockLine(1), dSize)
                        LockLine(0) = ComponentMath.GetExtendPt(LockLine(1), LockLine(0), dSize)
                    Else
                        LockArc.OriginPt = ComponentMath.GetOriginPtByMbr(CType(g, ArcBlock).DblMbr)
                        LockArc.Radius = ComponentMath.GetRadiusByMbr(CType(g, ArcBlock).DblMbr)
                        ' Angles are mirrored and swapped: 360 minus the end angle becomes the
                        ' start angle. Example: StartAng 30 and EndAng 90 give StartAngle 270 and
                        ' EndAngle 330. MouseMove and the step-1 arc branch use the same
                        ' convention.
                        LockArc.StartAngle = 360 - CType(g, ArcBlock).EndAng
                        LockArc.EndAngle = 360 - CType(g, ArcBlock).StartAng

                    End If
                End If

            End If

        ElseIf stepcount = 1 Then
            Dim dSize As Integer = 0
            ' First traced point, in real coordinates. It decides which side the component goes on
            ' when a single opening is locked.
            Dim CrossSrcPt As PointDouble = CadObj.TraceReal(0)
            Dim unquieGree As Integer
            Dim idArry() As Integer = Nothing
            FilterFid(CadObj.SelectFid, idArry)
            If idArry Is Nothing Then
                Exit Sub
            End If

            ' Starts a new edit step on the CAD object before any component is appended in this
            ' pass.
            CadObj.NewStep()
            Dim tempstr As String = DBOperationClass.GetInsProperPapram(GetCurType(), "单边搁置长度")
            If IsNumeric(tempstr) Then
                dSize = CInt(tempstr)
            End If
            unquieGree = DBOperationClass.GetPubId(GetCurType())
            For kkk As Integer = 0 To idArry.Length - 1
                ' Openings that fail the height test against the current floor's height are
                ' skipped without a message.
                If IsRightCT(GetRealCNO(DoorClass.MCNO), idArry(kkk), PaperClass.GetFloorHeight(PaperClass.Getlayerfrom(CadObj.CurPaper))) = False Then
                    Continue For
                End If
                Dim dg As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(DoorClass.MCNO), idArry(kkk))
                If dg Is Nothing Then
                    Continue For

                End If
                Dim windowlid As Integer = DBOperationClass.GetLayPenCode("窗台")
                ' An opening that already coincides with a windowsill (窗台) object on the QFGL
                ' layer is reported as a duplicate and skipped.
                If IsCoincide(dg, RealQFGLCNO, windowlid) Then
                    MsgBox("窗台重复")
                    Continue For
                End If

                If TypeOf dg Is PolyLineBlock Then
                    ' Finds the wall that contains the opening. wallFno and wallId are declared
                    ' outside the loop, so if no wall is found they keep the values from an
                    ' earlier opening.
                    GetDoortoWallFid(idArry(kkk), wallFno, wallId)
                    Dim polyl As New PolyLineBlock
                    CadObj.GetObjValue(CType(polyl, GraphicsBlock), GetRealCNO(DoorClass.MCNO), idArry(kkk))
                    Dim tempps(1) As PointDouble
                    ' GetCTPt writes the bearing ends into tempps, clipped against adjoining walls
                    ' where the wall end is closer than dSize.
                    If GetCTPt(wallFno, wallId, CadObj.GetRealFno(DoorClass.MCNO), idArry(kkk), dSize, tempps(0), tempps(1)) = True Then
                        Continue For
                    End If
                    Dim tempCtps() As PointDouble = Nothing
                    If LockLine Is Nothing Then

                        ' With several openings selected there is no locked line, so every opening
                        ' uses side 1.
                        flag = 1
                        If GetCTps(tempps(0), tempps(1), flag, GetRealCNO(DoorClass.MCNO), idArry(kkk), tempCtps, GetCurType()) = False Then
                            Continue For
                        End If
                    Else
                        flag = EnsurDirection(LockLine(0), LockLine(1), CrossSrcPt)
                        ' If the locked line and this opening's bearing line point the same way
                        ' (angle difference under 1 degree), the points keep their order.
                        ' Otherwise they are swapped so that flag, worked out against the locked
                        ' line, means the same side.
                        If Math.Abs(ComponentMath.GetLineAngle(LockLine(0), LockLine(1)) - ComponentMath.GetLineAngle(tempps(0), tempps(1))) < 1.0 Then
                            If GetCTps(tempps(0), tempps(1), flag, GetRealCNO(DoorClass.MCNO), idArry(kkk), tempCtps, GetCurType()) = False Then
                                Continue For
                            End If
                        Else
                            If GetCTps(tempps(1), tempps(0), flag, GetRealCNO(DoorClass.MCNO), idArry(kkk), tempCtps, GetCurType()) = False Then
                                Continue For
                            End If
                        End If
                    End If

                    ApendCT(GetCurType(), tempCtps)
                Else
                    Dim cttempCg As New ArcBlock
                    Dim tempCtps() As PointDouble = Nothing
                    CadObj.GetObjValue(CType(cttempCg, GraphicsBlock), GetRealCNO(DoorClass.MCNO), idArry(kkk))
                    Dim arcOri As PointDouble = ComponentMath.GetOriginPtByMbr(cttempCg.DblMbr)
                    Dim arcRadius As Double = ComponentMath.GetRadiusByMbr(cttempCg.DblMbr)
                    Dim Endangle As Double
                    Dim StartAngle As Double
                    Endangle = 360 - cttempCg.EndAng
                    StartAngle = 360 - cttempCg.StartAng
                    ' With several openings selected, each arc uses side 1. With one, the side
                    ' depends on whether the click is outside or inside the locked arc's radius.
                    If idArry.Length > 1 Then
                        flag = 1
                    Else
                        flag = EnsurDirection(LockArc, CrossSrcPt)
                    End If
                    ' Arc angles are passed end-first, matching the mirrored order stored in
                    ' LockArc.
                    If GetArcCtps(arcOri, arcRadius, Endangle, StartAngle, GetRealCNO(DoorClass.MCNO), idArry(kkk), flag, tempCtps, GetCurType(), dSize) = False Then
                        Continue For
                    End If
                    ' A missing or short point list exits the whole handler rather than skipping
                    ' to the next opening. Any remaining openings and the reset to step 0 are then
                    ' left undone.
                    If tempCtps Is Nothing Then
                        Exit Sub

                    End If
                    If tempCtps.Length < 6 Then
                        Exit Sub
                    End If
                    ApendArcCT(GetCurType(), ComponentMath.GetOriginPtByMbr(cttempCg.DblMbr), ComponentMath.GetRadiusByMbr(cttempCg.DblMbr), tempCtps)
                End If
            Next

            ' After every opening is processed, the preview is turned off and the tool returns to
            ' selecting openings.
            MouseMoveFlag = False
            SetInitState()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Works out the two bearing end points of a straight opening inside a straight wall, returned
    ''' through CrossPt1 and CrossPt2. By default each opening end is moved outward by gzlen. Arc
    ''' walls and other shapes are not handled.
    ''' </summary>
    Private Function GetCTPt(ByVal wfno As Integer, ByVal wfid As Integer, _
                        ByVal mfno As Integer, ByVal mfid As Integer, ByVal gzlen As Integer, ByRef CrossPt1 As PointDouble, ByRef CrossPt2 As PointDouble) As Boolean
        Dim mBlock As GraphicsBlock = CadObj.GetObjValue(mfno, mfid)
        Dim wBlock As GraphicsBlock = CadObj.GetObjValue(wfno, wfid)

        If TypeOf wBlock Is PolyLineBlock Then
            Dim WallDblmbr(1) As PointDouble
            wBlock.GetBegEndPoint(WallDblmbr(0), WallDblmbr(1))
            Dim doorDblmbr() As PointDouble = New PointDouble(1) {}
            mBlock.GetBegEndPoint(doorDblmbr(0), doorDblmbr(1))
            ' Both segments are put in a matching order, so that index 0 of the wall pairs with
            ' index 0 of the opening when the two distances are measured.
            ComponentMath.OrderLineArc(WallDblmbr, wBlock)
            ComponentMath.OrderLineArc(doorDblmbr, mBlock)
            CrossPt1 = ComponentMath.GetExtendPt(doorDblmbr(1), doorDblmbr(0), gzlen)
            CrossPt2 = ComponentMath.GetExtendPt(doorDblmbr(0), doorDblmbr(1), gzlen)
            Dim xList As New Collection
            Dim yList As New Collection
            ' disX is the gap between the wall start and the opening start, and disY the gap at
            ' the other end. A gap shorter than gzlen means the default bearing would pass the
            ' wall end. Example: gzlen 240 and disX 100 means the start side is clipped.
            Dim disX As Double = ComponentMath.CalcDistance(WallDblmbr(0), doorDblmbr(0))
            Dim disY As Double = ComponentMath.CalcDistance(WallDblmbr(1), doorDblmbr(1))
            If disX < gzlen OrElse disY < gzlen Then
                Dim recInt() As Integer = Nothing
                Dim vartemp As MBRVar = Nothing
                ' Searches the wall layer inside the wall's bounding box. Other walls touching the
                ' wall's start point go to xList, and walls touching its end point go to yList.
                LayerObjectClass.GetMbrValue(WallDblmbr, vartemp)
                recInt = Nothing
                CadObj.GetLayerObj(wfno, vartemp.XMin, vartemp.YMin, vartemp.XMax, vartemp.YMax, recInt, True)
                For i As Integer = 0 To recInt.Length - 1
                    If recInt(i) <> wfid Then
                        Dim TempG As GraphicsBlock = CadObj.GetObjValue(wfno, recInt(i))
                        Dim ptxtemp1, ptxtemp2 As PointDouble
                        TempG.GetBegEndPoint(ptxtemp1, ptxtemp2)
                        If (ComponentMath.IsSamePoint(ptxtemp1, WallDblmbr(0)) OrElse ComponentMath.IsSamePoint(ptxtemp2, WallDblmbr(0))) Then
                            xList.Add(recInt(i))
                        ElseIf (ComponentMath.IsSamePoint(ptxtemp1, WallDblmbr(1)) OrElse ComponentMath.IsSamePoint(ptxtemp2, WallDblmbr(1))) Then
                            yList.Add(recInt(i))
                        End If
                    End If
                Next
                ' Start side: each adjoining wall's line on layer wfno+1 is intersected with this
                ' wall's axis. A hit within gzlen of the opening start that passes IsBreakLine is
                ' kept if it is the nearest so far to the wall's far end. If it fails IsBreakLine,
                ' the line on wfno+2 is tried instead.
                If disX < gzlen Then

                    If xList.Count > 0 Then
                        Dim MinDisX As Double = Double.MaxValue

                        For Each FidX As Integer In xList
                            Dim IntPtx As PointDouble
                            Dim tempgrapy As GraphicsBlock = CadObj.GetObjValue(wfno + 1, FidX)
                            Dim Temppara1 As PointDouble, Temppara2 As PointDouble
                            tempgrapy.GetBegEndPoint(Temppara1, Temppara2)
                            IntPtx = ComponentMath.GetTowLineIntersecPt(WallDblmbr(0), WallDblmbr(1), Temppara1, Temppara2)
                            If ComponentMath.CalcDistance(IntPtx, doorDblmbr(0)) > gzlen Then
                                Continue For
                            Else

                                If ComponentMath.IsBreakLine(Temppara1, Temppara2, IntPtx) Then

                                    If ComponentMath.CalcDistance(WallDblmbr(1), IntPtx) < MinDisX Then
                                        MinDisX = ComponentMath.CalcDistance(WallDblmbr(1), IntPtx)
                                        CrossPt1 = IntPtx
                                    End If
                                Else
                                    tempgrapy = CadObj.GetObjValue(wfno + 2, FidX)
                                    tempgrapy.GetBegEndPoint(Temppara1, Temppara2)
                                    IntPtx = ComponentMath.GetTowLineIntersecPt(WallDblmbr(0), WallDblmbr(1), Temppara1, Temppara2)
                                    If ComponentMath.CalcDistance(IntPtx, doorDblmbr(0)) > gzlen Then
                                        Continue For
                                    Else
                                        If ComponentMath.IsBreakLine(Temppara1, Temppara2, IntPtx) Then

                                            If ComponentMath.CalcDistance(WallDblmbr(1), IntPtx) < MinDisX Then
                                                MinDisX = ComponentMath.CalcDistance(WallDblmbr(1), IntPtx)
                                                CrossPt1 = IntPtx
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' With no adjoining wall at the start, the bearing stops at the wall's own
                        ' start point.
                        CrossPt1 = WallDblmbr(0)
                    End If
                End If
                ' End side: the same search as for the start side, measured from the opening end
                ' and ranked by distance to the wall's start point.
                If disY < gzlen Then
                    If yList.Count > 0 Then
                        Dim MinDisY As Double = Double.MaxValue

                        For Each FidY As Integer In yList
                            Dim IntPty As PointDouble
                            Dim tempgrapy As GraphicsBlock = CadObj.GetObjValue(wfno + 1, FidY)
                            Dim Temppara1 As PointDouble, Temppara2 As PointDouble
                            tempgrapy.GetBegEndPoint(Temppara1, Temppara2)
                            IntPty = ComponentMath.GetTowLineIntersecPt(WallDblmbr(0), WallDblmbr(1), Temppara1, Temppara2)
                            If ComponentMath.CalcDistance(IntPty, doorDblmbr(1)) > gzlen Then
                                Continue For
                            Else

                                If ComponentMath.IsBreakLine(Temppara1, Temppara2, IntPty) Then

                                    If ComponentMath.CalcDistance(WallDblmbr(0), IntPty) < MinDisY Then
                                        MinDisY = ComponentMath.CalcDistance(WallDblmbr(0), IntPty)
                                        CrossPt2 = IntPty
                                    End If
                                Else
                                    tempgrapy = CadObj.GetObjValue(wfno + 2, FidY)
                                    tempgrapy.GetBegEndPoint(Temppara1, Temppara2)
                                    IntPty = ComponentMath.GetTowLineIntersecPt(WallDblmbr(0), WallDblmbr(1), Temppara1, Temppara2)
                                    If ComponentMath.CalcDistance(IntPty, doorDblmbr(1)) > gzlen Then
                                        Continue For
                                    Else
                                        If ComponentMath.IsBreakLine(Temppara1, Temppara2, IntPty) Then

                                            If ComponentMath.CalcDistance(WallDblmbr(0), IntPty) < MinDisY Then
                                                MinDisY = ComponentMath.CalcDistance(WallDblmbr(0), IntPty)
                                                CrossPt2 = IntPty
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' With no adjoining wall at the end, the bearing stops at the wall's own
                        ' end point.
                        CrossPt2 = WallDblmbr(1)
                    End If
                End If
            Else
                Return False

            End If
        ElseIf TypeOf wBlock Is ArcBlock Then
        Else
            Return False
        End If
        Return False

    End Function

    ''' <summary>
    ''' Reports whether a wall already carries a QFGL component of this type whose height range
    ''' overlaps the new one. The wall is looked up on the wall layer by wfid. wfno is only passed
    ''' to the height query.
    ''' </summary>
    Public Function IsCTRepeat(ByVal wfno As Integer, ByVal wfid As Integer, ByVal type As Integer) As Boolean
        Dim bufferLayerName As String
        Dim qfgllayerid As Integer
        Dim qfglfids() As Integer
        Dim buffercurFH As Integer
        Dim wallBlock As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), wfid)
        ' A wall id that cannot be found is treated as a repeat, so the caller will not place
        ' anything.
        If wallBlock Is Nothing Then
            Return True
        End If
        Dim wmbr As New MBRVar
        LayerObjectClass.GetMbrValue(wallBlock, wmbr)
        qfglfids = Nothing
        CadObj.GetLayerObj(RealQFGLCNO, wmbr.XMin, wmbr.YMin, wmbr.XMax, wmbr.YMax, qfglfids, True)
        If qfglfids Is Nothing Then
            Return False
        End If

        qfgllayerid = DBOperationClass.GetLayPenCode(type)
        bufferLayerName = DBOperationClass.GetClassName(type)
        Dim curCThei As Integer = 0
        Dim curDhei As Integer = 0
        buffercurFH = PaperClass.GetFloorHeight(PaperClass.Getlayerfrom(CadObj.CurPaper))
        ' For an upturned beam (反梁), the bottom elevation comes from the property (0 if not
        ' numeric) and the top is bottom plus height. Every other type takes its top from the
        ' property (defaulting to the floor height) and puts the bottom one height lower. Example:
        ' floor height 3000 and height 400 give 2600 to 3000.
        If bufferLayerName = "反梁" Then
            Dim tempB As Integer

            Dim tempstr As String = DBOperationClass.GetInsProperPapram(type, "楼层 底标高(mm)")
            If IsNumeric(tempstr) = False Then
                curDhei = 0
            Else
                curDhei = CInt(tempstr)
            End If

            tempB = GraphySizeClass.GetQFGHeight(type)
            curCThei = curDhei + tempB
        Else
            Dim tempB As Integer
            Dim tempstr As String = DBOperationClass.GetInsProperPapram(type, "楼层 顶标高(mm)")
            If IsNumeric(tempstr) = False Then
                curCThei = buffercurFH
            Else
                curCThei = CInt(tempstr)
            End If
            tempB = GraphySizeClass.GetQFGHeight(type)
            curDhei = curCThei - tempB
        End If

        For i As Integer = 0 To qfglfids.Length - 1
            Dim TempG As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, qfglfids(i))
            ' Only objects drawn with this type's pen code, or the code one above it, are
            ' compared.
            If TempG.PenCode = qfgllayerid Or TempG.PenCode = qfgllayerid + 1 Then
                Dim tempCDHEI As Integer = 0
                Dim tempCCHEI As Integer = 0
                UpDownHeightClass.GetQFUDHeight(CadObj, RealQFGLCNO, qfglfids(i), wfno, wfid, buffercurFH, tempCDHEI, tempCCHEI)
                ' A repeat needs both an overlapping height range (tolerance 0) and geometry
                ' matching the wall.
                If IsCross(curCThei, curDhei, tempCDHEI, tempCCHEI, 0) Then
                    If LayerObjectClass.IsSameGraphy(wallBlock, TempG) Then
                        Return True

                    End If
                End If
            End If
        Next
        Return False
    End Function

    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Draws the step-1 preview for a single selected opening, on the side of the cursor, in screen
    ''' coordinates. The drawing goes directly to CadObj.G.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As Drawing.Point)
        Dim tempPt1 As PointDouble
        Dim idArry() As Integer = Nothing
        FilterFid(CadObj.SelectFid, idArry)
        If idArry Is Nothing Then
            Exit Sub
        End If
        ' Previews only when exactly one opening is selected, because only then is LockLine or
        ' LockArc set.
        If idArry.Length > 1 Then
            Exit Sub
        End If
        If MouseMoveFlag = True Then

            Dim dSize As Integer = 0
            Dim tempstr As String = DBOperationClass.GetInsProperPapram(GetCurType(), "单边搁置长度")
            If IsNumeric(tempstr) Then
                dSize = CInt(tempstr)
            End If

            If LockLine Is Nothing = False Then
                tempPt1 = CadObj.SrcToReal(p)
                ' The side flag is stored in the field, but the step-1 click recomputes it from
                ' the traced point rather than reading this value.
                flag = EnsurDirection(LockLine(0), LockLine(1), tempPt1)
                Dim newtempps() As PointDouble = Nothing
                ' Uses the locked line, whose ends were already moved by the bearing length at
                ' step 0, and not the wall-clipped points that the click path computes.
                If GetCTps(LockLine(0), LockLine(1), flag, LockFno, LockFid, newtempps, GetCurType()) = False Then
                    Exit Sub
                End If
                If newtempps Is Nothing Then

                    Exit Sub
                End If

                ' DrawCT and DrawArcCT index up to point 5, so fewer than six points are not
                ' drawn.
                If newtempps.Length < 6 Then
                    Exit Sub
                End If
                For j As Integer = 0 To newtempps.Length - 1
                    newtempps(j) = CadObj.RealToSrc(newtempps(j))
                Next
                DrawCT(newtempps)
            Else
                tempPt1 = CadObj.SrcToReal(p)
                ' Outside the arc's radius gives side 1, and inside or on it gives -1.
                flag = EnsurDirection(LockArc, tempPt1)
                Dim newtempps() As PointDouble = Nothing
                Dim arcOri As PointDouble = LockArc.OriginPt
                Dim Endangle As Double
                Dim arcRadius As Double = LockArc.Radius
                Dim StartAngle As Double = LockArc.StartAngle
                Endangle = LockArc.EndAngle
                If GetArcCtps(arcOri, arcRadius, StartAngle, Endangle, LockFno, LockFid, flag, newtempps, GetCurType(), dSize) = False Then
                    Exit Sub
                End If

                If newtempps Is Nothing Then

                    Exit Sub
                End If
                If newtempps.Length < 6 Then
                    Exit Sub
                End If
                For j As Integer = 0 To newtempps.Length - 1
                    newtempps(j) = CadObj.RealToSrc(newtempps(j))
                Next
                DrawArcCT(newtempps)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the wall containing opening dfid, using the opening and wall layers of the
    ''' architectural plan (建筑平面图) paper for the current floor. wfno is always set. wfid is set only
    ''' when a containing wall is found, and otherwise keeps the caller's value.
    ''' </summary>
    Private Sub GetDoortoWallFid(ByVal dfid As Integer, ByRef wfno As Integer, ByRef wfid As Integer)
        Dim doorGrapy As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(PaperClass.GetPaperId("建筑平面图", PaperClass.Getlayerfrom(CadObj.CurPaper)), DoorClass.MCNO), dfid)
        If doorGrapy Is Nothing Then
            Exit Sub
        End If
        Dim dvar As New MBRVar
        LayerObjectClass.GetMbrValue(doorGrapy, dvar)
        Dim tempwfid() As Integer = Nothing
        wfno = GetRealCNO(PaperClass.GetPaperId("建筑平面图", PaperClass.Getlayerfrom(CadObj.CurPaper)), CInt(WallClass.QCNO))
        ' Only walls whose extents fall in the opening's bounding box are candidates, and the
        ' first one that contains the opening wins.
        CadObj.GetLayerObj(wfno, dvar.XMin, dvar.YMin, dvar.XMax, dvar.YMax, tempwfid, True)
        If tempwfid Is Nothing Then
            Exit Sub
        End If
        Dim tempg As GraphicsBlock
        For i As Integer = 0 To tempwfid.Length - 1
            tempg = CadObj.GetObjValue(wfno, tempwfid(i))
            If tempg Is Nothing Then
                Continue For
            End If
            If LayerObjectClass.WallContainDoor(tempg, doorGrapy) Then
                wfid = tempwfid(i)
                Exit Sub
            End If
        Next
    End Sub


    ''' <summary>
    ''' Draws segment 0-1, then a quadrilateral through points 2, 4, 5 and 3.
    ''' </summary>
    Private Sub DrawCT(ByVal tempps() As PointDouble)
        If tempps Is Nothing Then
            Exit Sub
        End If
        If tempps.Length < 6 Then
            Exit Sub
        End If
        Dim rec2() As Point = Nothing
        ComponentMath.PsDblToPs(tempps, rec2)
        CadObj.G.DrawLine(Pens.PaleGreen, rec2(0), rec2(1))
        CadObj.G.DrawLine(Pens.PaleGreen, rec2(2), rec2(4))
        CadObj.G.DrawLine(Pens.PaleGreen, rec2(2), rec2(3))
        CadObj.G.DrawLine(Pens.PaleGreen, rec2(4), rec2(5))
        CadObj.G.DrawLine(Pens.PaleGreen, rec2(3), rec2(5))
    End Sub

    Private Sub DrawArcCT(ByVal ps() As PointDouble)
        If ps Is Nothing Then
            Exit Sub
        End If

        If ps.Length < 6 Then
            Exit Sub
        End If
        Dim startangle As Double = 0.0
        Dim oricenter As New PointDouble
        Dim radius As Double = 0
        oricenter = CadObj.RealToSrc(LockArc.OriginPt)
        ' The sweep is measured between points 0 and 1 about the centre. When it is 180 or more,
        ' drawing starts from point 1 and the sweep is folded to 360 minus it. Example: 300 gives
        ' a start at point 1 and a sweep of 60.
        Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), oricenter)
        If tempangle < 180 Then
            startangle = ComponentMath.GetLineAngle(ps(0), oricenter)
        Else
            startangle = ComponentMath.GetLineAngle(ps(1), oricenter)
        End If
        If tempangle > 180 Then
            tempangle = 360 - tempangle
        End If
        radius = ComponentMath.CalcDistance(oricenter, ps(0))
        CadObj.G.DrawArc(Drawing.Pens.PaleGreen, CSng(oricenter.X - radius), CSng(oricenter.Y - radius), CSng(2 * radius), CSng(2 * radius), CSng(startangle), CSng(tempangle))
        radius = ComponentMath.CalcDistance(oricenter, ps(2))
        CadObj.G.DrawArc(Drawing.Pens.PaleGreen, CSng(oricenter.X - radius), CSng(oricenter.Y - radius), CSng(2 * radius), CSng(2 * radius), CSng(startangle), CSng(tempangle))
        radius = ComponentMath.CalcDistance(oricenter, ps(4))
        CadObj.G.DrawArc(Drawing.Pens.PaleGreen, CSng(oricenter.X - radius), CSng(oricenter.Y - radius), CSng(2 * radius), CSng(2 * radius), CSng(startangle), CSng(tempangle))
        CadObj.G.DrawLine(Drawing.Pens.PaleGreen, ComponentMath.PointDblToPoint(ps(2)), ComponentMath.PointDblToPoint(ps(4)))
        CadObj.G.DrawLine(Drawing.Pens.PaleGreen, ComponentMath.PointDblToPoint(ps(3)), ComponentMath.PointDblToPoint(ps(5)))


    End Sub
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)

    End Sub
    ''' <summary>
    ''' Rebuilds every component of the given type after the bearing length changes from OldValue to
    ''' vaule. An end still at its old default position moves to the new default. An end that was
    ''' clipped against an adjoining wall keeps its current point.
    ''' </summary>
    Public Sub RedrawCTGZ(ByVal InputCadObj As CadCore, ByVal type As Integer, _
                          ByVal vaule As Integer, ByVal OldValue As Integer)
        Me.CadObj = InputCadObj
        Dim wfno As Integer
        Dim wfid As Integer
        Dim mcno As Integer

        Dim newThickness As Integer = vaule
        Dim curGraphy As GraphicsBlock
        mcno = DBOperationClass.GetPaperId(type)
        Dim qfglcno As Integer = GetRealCNO(mcno, QFGGirderClass.QFGLCNO)

        Dim qfgddfids() As Integer = Nothing
        ' Collects the QFGL objects whose field 2 equals the type. GetDoorPfid then gives the host
        ' opening of each one through wfno and wfid.
        CadObj.GetFidsByField(qfglcno, qfgddfids, 2, type)
        If qfgddfids Is Nothing = False Then
            If qfgddfids.Length = 0 Then
                Exit Sub
            End If
            Dim curgrapypt As New GraphyRec
            For i As Integer = 0 To qfgddfids.Length - 1
                If GetDoorPfid(qfglcno, qfgddfids(i), wfno, wfid) = False Then
                    Continue For
                End If
                curGraphy = CadObj.GetObjValue(wfno, wfid)
                If curGraphy Is Nothing Then
                    Continue For
                End If
                If TypeOf curGraphy Is PolyLineBlock Then
                    Dim curps() As PointDouble = Nothing
                    Dim newsgarry() As PointDouble
                    ReDim newsgarry(1)

                    Dim oldgrayry() As PointDouble
                    ReDim oldgrayry(1)
                    newsgarry(0) = ComponentMath.GetExtendPt(CType(curGraphy, PolyLineBlock).ps(1), CType(curGraphy, PolyLineBlock).ps(0), vaule)
                    newsgarry(1) = ComponentMath.GetExtendPt(CType(curGraphy, PolyLineBlock).ps(0), CType(curGraphy, PolyLineBlock).ps(1), vaule)
                    oldgrayry(0) = ComponentMath.GetExtendPt(CType(curGraphy, PolyLineBlock).ps(1), CType(curGraphy, PolyLineBlock).ps(0), OldValue)
                    oldgrayry(1) = ComponentMath.GetExtendPt(CType(curGraphy, PolyLineBlock).ps(0), CType(curGraphy, PolyLineBlock).ps(1), OldValue)
                    Dim oldgraypoint(1) As PointDouble
                    ' This local flag hides the class field, so redrawing does not change the
                    ' interactive side state.
                    Dim flag As Integer
                    Dim tempobjy As GraphicsBlock = CadObj.GetObjValue(qfglcno, qfgddfids(i))
                    tempobjy.GetBegEndPoint(oldgraypoint(0), oldgraypoint(1))
                    flag = 0
                    ' flag adds 1 if the component touches the old default start and 2 if it
                    ' touches the old default end. Example: only the start matching gives 1, so
                    ' the new start is used and the component's other existing point is kept as
                    ' the end.
                    If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(0)) OrElse ComponentMath.IsSamePoint(oldgraypoint(1), oldgrayry(0)) Then
                        flag = flag + 1
                    End If
                    If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(1)) OrElse ComponentMath.IsSamePoint(oldgraypoint(1), oldgrayry(1)) Then
                        flag = flag + 2
                    End If
                    If flag = 1 Then

                        If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(0)) Then
                            newsgarry(1) = oldgraypoint(1)
                        Else

                            newsgarry(1) = oldgraypoint(0)
                        End If
                    ElseIf flag = 2 Then
                        If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(1)) Then
                            newsgarry(0) = oldgraypoint(1)
                        Else

                            newsgarry(0) = oldgraypoint(0)
                        End If
                    ElseIf flag = 3 Then
                        newsgarry(0) = newsgarry(0)
                        newsgarry(1) = newsgarry(1)
                    ElseIf flag = 0 Then
                        Continue For
                    End If

                    ' Rebuilt components always use side 1.
                    If GetCTps(newsgarry(0), newsgarry(1), 1, wfno, wfid, curps, type) = False Then
                        Continue For
                    End If
                    EditCT(qfglcno, qfgddfids(i), CType(curps, PointDouble()))
                Else
                    ' Here radius holds the angle that the bearing length spans on the arc, from
                    ' GetArcAngleByLength. The default ends sit that many degrees before the start
                    ' angle and after the end angle.
                    Dim radius As Double = GetArcAngleByLength(ComponentMath.GetRadiusByMbr(CType(curGraphy, ArcBlock).DblMbr), vaule)
                    Dim arcOri As PointDouble = ComponentMath.GetOriginPtByMbr(curGraphy.DblMbr)

                    Dim Endangle As Double
                    Dim arcRadius As Double = ComponentMath.GetRadiusByMbr(curGraphy.DblMbr)
                    Dim StartAngle As Double = 360 - CType(curGraphy, ArcBlock).EndAng
                    Endangle = 360 - CType(curGraphy, ArcBlock).StartAng

                    Dim newsgarry() As PointDouble
                    ReDim newsgarry(1)
                    newsgarry(0) = ComponentMath.GetExtendPt(arcOri, StartAngle - radius, arcRadius)
                    newsgarry(1) = ComponentMath.GetExtendPt(arcOri, Endangle + radius, arcRadius)

                    Dim oldgrayry() As PointDouble
                    ReDim oldgrayry(1)
                    radius = GetArcAngleByLength(ComponentMath.GetRadiusByMbr(CType(curGraphy, ArcBlock).DblMbr), OldValue)

                    oldgrayry(0) = ComponentMath.GetExtendPt(arcOri, StartAngle - radius, arcRadius)
                    oldgrayry(1) = ComponentMath.GetExtendPt(arcOri, Endangle + radius, arcRadius)

                    Dim oldgraypoint(1) As PointDouble
                    Dim flag As Integer
                    Dim tempobjy As GraphicsBlock = CadObj.GetObjValue(qfglcno, qfgddfids(i))
                    tempobjy.GetBegEndPoint(oldgraypoint(0), oldgraypoint(1))
                    flag = 0
                    ' Same end-matching rule as the straight case, using angle-based default
                    ' points.
                    If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(0)) OrElse ComponentMath.IsSamePoint(oldgraypoint(1), oldgrayry(0)) Then
                        flag = flag + 1
                    End If
                    If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(1)) OrElse ComponentMath.IsSamePoint(oldgraypoint(1), oldgrayry(1)) Then
                        flag = flag + 2
                    End If
                    If flag = 1 Then

                        If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(0)) Then
                            newsgarry(1) = oldgraypoint(1)
                        Else

                            newsgarry(1) = oldgraypoint(0)
                        End If
                    ElseIf flag = 2 Then
                        If ComponentMath.IsSamePoint(oldgraypoint(0), oldgrayry(1)) Then
                            newsgarry(0) = oldgraypoint(1)
                        Else

                            newsgarry(0) = oldgraypoint(0)
                        End If
                    ElseIf flag = 3 Then
                        newsgarry(0) = newsgarry(0)
                        newsgarry(1) = newsgarry(1)
                    ElseIf flag = 0 Then
                        Continue For
                    End If

                    Dim tempps() As PointDouble = Nothing
                    ' The new ends are turned back into angles about the centre before the arc
                    ' points are computed.
                    Dim oldanglz1 As Double = ComponentMath.GetLineAngle(newsgarry(0), arcOri)
                    Dim oldanglz2 As Double = ComponentMath.GetLineAngle(newsgarry(1), arcOri)
                    If GetArcCtps(arcOri, arcRadius, oldanglz1, oldanglz2, wfno, wfid, 1, tempps, type, vaule) = False Then
                        Continue For
                    End If

                    ' A missing point list stops the loop. A list of fewer than six points leaves
                    ' the whole method.
                    If tempps Is Nothing = True Then
                        Exit For
                    Else
                        If tempps.Length < 6 Then
                            Exit Sub
                        End If
                    End If
                    EditArcCT(arcOri, arcRadius, oldanglz1, oldanglz2, tempps, qfglcno, qfgddfids(i), type)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns to step 0: selection is limited to the three door/window layers, locked geometry and
    ''' preview are cleared, and the point-pick tool, select cursor and "请选择门窗洞" (select an opening)
    ''' tip are restored. Trace points and the selection are also cleared.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(2)

        CNOArry(0) = GetRealCNO(DoorClass.MCNO)
        CNOArry(1) = GetRealCNO(DoorClass.MCNO1)
        CNOArry(2) = GetRealCNO(DoorClass.MFCNO)
        stepcount = 0
        flag = 1
        LockFno = 0
        LockFid = 0
        LockLine = Nothing
        LockArc = Nothing
        MouseMoveFlag = False
        CadObj.SetTool(CadLib.ToolInfo.SetPoint, CNOArry, True)
        CadObj.SetTipInfo(TipType.Common, "请选择门窗洞", "")
        CadObj.SetCursor(CadLib.CursorType.Select)
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
    End Sub
    ''' <summary>
    ''' Works out which side of the line through linePt1 and linePt2 the point lineOut lies on. b
    ''' and c are the two opposite directions of the line, and a is the direction from lineOut to
    ''' linePt1. Example: b=0 and c=180 give -1 for a=90 and 1 for a=270.
    ''' </summary>
    Public Function EnsurDirection(ByVal linePt1 As PointDouble, ByVal linePt2 As PointDouble, ByVal lineOut As PointDouble) As Integer
        Dim a, b, c As Double
        b = ComponentMath.GetLineAngle(linePt1, linePt2)
        c = ComponentMath.GetLineAngle(linePt2, linePt1)
        a = ComponentMath.GetLineAngle(lineOut, linePt1)

        ' The interval between the two directions is tested from the smaller one, and the sign is
        ' flipped in the branch where it is reversed, so the result depends only on the side and
        ' not on which direction is larger.
        If c < b Then
            If a > c And a < b Then
                Return 1
            Else

                Return -1
            End If
        Else
            If a > b And a < c Then
                Return -1
            Else
                Return 1
            End If

        End If
    End Function
    ''' <summary>
    ''' Returns 1 when outPt is farther from the arc centre than its radius, and -1 when it is
    ''' inside or exactly on the circle.
    ''' </summary>
    Public Function EnsurDirection(ByVal arc As ArcShape, ByVal outPt As PointDouble) As Integer

        If ComponentMath.CalcDistance(outPt, arc.OriginPt) > arc.Radius Then
            Return 1
        Else
            Return -1

        End If

    End Function
End Class
