' Implements an interactive wall offset command on top of WallClass. The user picks walls, fixes
' an offset distance either with two clicked points or a typed number, then clicks once more; each
' chosen wall is deleted and redrawn that distance away, on the side of the clicked point. Before
' a wall is removed, the doors, windows, holes and stairs it contains are moved with it: straight
' ones are copied and deleted, arc ones are rebuilt on the shifted radius. Walls meeting it at
' right angles have their shared end moved so they stay joined. The fields DirecFlag, OffLength
' and stepcount carry the command's progress between mouse and key events, and SetInitState
' returns them to the first step.
Imports System.Math
Imports CadLib
Imports CPTCalc
Imports Func

Public Class WallOffClass
    Inherits WallClass
    ''' <summary>
    ''' True once the offset distance is known, whether from two clicks or typed text. While it is
    ''' False, left clicks measure the distance instead of performing the offset.
    ''' </summary>
    Dim DirecFlag As Boolean = False
    ''' <summary>
    ''' Offset distance in drawing units, applied to the wall, its hosted objects and its
    ''' perpendicular neighbours. It is only read after DirecFlag becomes True.
    ''' </summary>
    Dim OffLength As Double = 0
    ''' <summary>
    ''' Counts the first measuring click. 0 means no point has been taken yet; 1 means the next
    ''' click closes the distance from TraceReal(0) to TraceReal(1).
    ''' </summary>
    Dim stepcount As Int32 = 0

    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        ' Each activation starts from step 1, with no traced points, no selection and DirecFlag
        ' cleared.
        SetInitState()
    End Sub

    ''' <summary>
    ''' command的输入
    ''' </summary>
    ''' <param name="Value1"></param>
    ''' <param name="Value2"></param>
    ''' <remarks></remarks>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Typed input is accepted only before the distance is fixed. After that, text is ignored
        ' and the command waits for the side click.
        If DirecFlag = False Then
            ' Non-numeric text, such as a letter, leaves every field unchanged and the prompt
            ' where it was.
            If IsNumeric(Value1) = False Then
                Return
            End If
            DirecFlag = True
            ' The string is converted implicitly to Double. Typing 240 sets OffLength to 240 and
            ' skips the two-point measurement, so the next left click performs the offset.
            OffLength = Value1
            SettipMsg("墙体偏移", 3, TipType.Primary, ToolInfo.Info, CursorType.Normal, Nothing)
            CadObj.Repaint(1)
        End If
    End Sub

    ''' <summary>
    ''' 取消类的某些暂存动作
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Overrides Sub KeyPress(ByVal key As Int32)
        ' Any key, whatever its code, abandons the pending steps through the base class
        ' ResetState.
        ResetState()
    End Sub

    ''' <summary>
    ''' 右键按下弹起结束标准偏移函数
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub RightClick(ByVal X As Int32, ByVal Y As Int32, ByRef ret As Boolean)
        ' Right click is routed through KeyPress, so it cancels exactly as a key press does.
        KeyPress(0)
    End Sub

    ''' <summary>
    ''' 左键按下弹起依次选择墙壁，方向跟偏移距离，在步骤二用户可以直接输入偏移距离
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Int32, ByVal Y As Int32, ByRef ret As Boolean)
        ' The meaning of a click depends on state. With no selection it picks walls; with a
        ' selection but no distance it takes the two measuring points; with a distance it applies
        ' the offset toward CadObj.TraceReal(0) and returns to step 1.
        If CadObj.SelectFid Is Nothing Then
            ' Tries to pick walls under the cursor. If the pick still yields nothing, the command
            ' stays in step 1 with the same prompt.
            CadObj.GetSelectedObj()
            AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, True)
            If CadObj.SelectFid Is Nothing Then
                Return
            End If

            ' Step 2 asks for point locations, which the following clicks use to measure the
            ' distance.
            SettipMsg("墙体偏移", 2, TipType.Selec, ToolInfo.Pointloc, CursorType.Normal, Nothing)
        Else
            If DirecFlag = False Then
                ' The first measuring click only advances the prompt. The distance is computed on
                ' the second click, once two traced points exist.
                If stepcount = 0 Then
                    CadObj.SetTipInfo(TipType.Primary, "下一点", "")
                    stepcount = 1
                Else
                    DirecFlag = True
                    ' Example: traced points (0,0) and (0,240) give an OffLength of 240, and the
                    ' prompt moves to step 3.
                    OffLength = CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))

                    SettipMsg("墙体偏移", 3, TipType.Primary, ToolInfo.Info, CursorType.Normal, Nothing)
                End If
            Else
                Dim fids() As Int32 = Nothing
                ' FilterFid narrows the selected ids to fids. When it yields none, nothing is
                ' edited, but the state is still reset below.
                FilterFid(CadObj.SelectFid, fids)
                If Not fids Is Nothing AndAlso fids.Length > 0 Then
                    CadObj.NewStep()
                    For i As Int32 = 0 To fids.Length - 1
                        ' Walls are looked up on RealQCNO only; an id with no object there is
                        ' skipped.
                        Dim curWallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO, fids(i))
                        If curWallObj Is Nothing Then
                            Continue For
                        End If
                        Dim wallFno As Integer = RealQCNO
                        Dim wallFid As Integer = fids(i)
                        '第二步偏移
                        Dim InpenCode As Int32 = curWallObj.PenCode
                        Dim outPenCode As Int32 = InpenCode
                        Dim inpenCode1 As Int32 = 0
                        Dim inpenCode2 As Int32 = 0
                        Dim inpenCode3 As Int32 = 0
                        '内部信息第一行
                        Dim curInObj1 As CadLib.GraphicsBlock = CadObj.GetObjValue(wallFno + 1, wallFid)
                        If Not curInObj1 Is Nothing Then
                            inpenCode1 = curInObj1.PenCode
                        Else
                            inpenCode1 = InpenCode
                        End If
                        '内部信息第二行
                        Dim curInObj2 As CadLib.GraphicsBlock = CadObj.GetObjValue(wallFno + 2, wallFid)
                        If Not curInObj2 Is Nothing Then
                            inpenCode2 = curInObj2.PenCode
                        Else
                            inpenCode2 = InpenCode
                        End If
                        '内部信息第三行
                        Dim curInObj3 As CadLib.GraphicsBlock = CadObj.GetObjValue(wallFno + 3, wallFid)
                        If Not curInObj3 Is Nothing Then
                            inpenCode3 = curInObj3.PenCode
                        Else
                            inpenCode3 = InpenCode
                        End If

                        Dim curwfid() As Int32 = Nothing

                        ' Order matters here. Neighbours and hosted objects must be found while
                        ' the wall still exists, because both searches query objects around the
                        ' wall's own bounding box and geometry.
                        GetOffwallCurWall(RealQCNO, fids(i), curwfid)
                        MCDoff(RealQCNO, fids(i), OffLength, CadObj.TraceReal(0))

                        Dim rec As CadLib.GraphyRec = New CadLib.GraphyRec
                        ' The record is read before deletion so the redrawn wall keeps its status
                        ' and type.
                        CadObj.GetRecByfid(RealQCNO, fids(i), rec)

                        ' After the delete, the previously fetched curWallObj is still used as the
                        ' geometry source for adjusting the neighbours and for the redraw.
                        MyBase.Delete(RealQCNO, fids(i))
                        CurWallChange(curWallObj, curwfid, OffLength, CadObj.TraceReal(0))
                        ' rec.status is passed as TemWallOff's id parameter and goes on to
                        ' DrawEidtWall, together with the four pen codes saved above.
                        TemWallOff(curWallObj, fids(i), rec.status, OffLength, CadObj.TraceReal(0), rec.type, outPenCode, inpenCode1, inpenCode2, inpenCode3)
                    Next
                End If
                ' Whether or not anything was offset, the command returns to step 1, clearing the
                ' selection and the traced points.
                SetInitState()
                CadObj.Repaint(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 门垛偏移
    ''' </summary>
    ''' <param name="wfno"></param>
    ''' <param name="wfid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub MCDoff(ByVal wfno As Integer, ByVal wfid As Integer, ByVal offLen As Double, ByVal outPt As PointDouble)
        '获得当前墙体一侧的门垛，窗，洞，楼梯
        Dim MCfids() As Int32 = Nothing
        ' Moves everything hosted on the wall before the wall itself changes. Door-layer objects
        ' are dispatched by class name; stair objects are then handled from their own layer.
        Dim Lfids() As Int32 = Nothing
        Dim curwMfid() As Int32 = Nothing
        ' MCfids stays Nothing when the wall contains no door-layer object, because GetCurWallFids
        ' only allocates the array on its first match.
        GetCurWallFids(wfno, wfid, GetRealCNO(DoorClass.MCNO), MCfids)

        If Not MCfids Is Nothing Then
            '获得门垛窗洞属性信息
            Dim curMCDRec As New CadLib.GraphyRec()
            Dim curCptObj As CadLib.GraphicsBlock
            Dim MCDLayName As String = Nothing

            For j As Integer = 0 To MCfids.Length - 1
                curCptObj = CadObj.GetObjValue(GetRealCNO(DoorClass.MCNO), MCfids(j), curMCDRec)
                ' The class name decides the handler. A name other than 门, 窗 or 洞 leaves that
                ' object where it is.
                MCDLayName = GetClassName(curMCDRec.type)
                Select Case MCDLayName
                    Case "门"
                        DoorCptOff(GetRealCNO(DoorClass.MCNO), MCfids(j), offLen, outPt)
                    Case "窗"
                        WinCptOff(GetRealCNO(DoorClass.MCNO), MCfids(j), offLen, outPt)
                    Case "洞"
                        HoleCptOff(GetRealCNO(DoorClass.MCNO), MCfids(j), offLen, outPt)
                End Select
            Next
        End If

        '偏移楼梯
        GetCurWallFids(wfno, wfid, GetRealCNO(QFGGirderClass.QFGLCNO), Lfids)

        ' Stairs are handled after the door layer. With none found, the method ends here.
        If Lfids Is Nothing Then
            Return
        End If

        For i As Integer = 0 To Lfids.Length - 1
            ' The wall fid is passed along so an arc stair can size its band from the wall
            ' thickness.
            LCptOff(wfid, GetRealCNO(QFGGirderClass.QFGLCNO), Lfids(i), offLen, outPt)
        Next

    End Sub

    ''' <summary>
    ''' 获得当前墙的图元
    ''' </summary>
    ''' <param name="wfno"></param>
    ''' <param name="wfid"></param>
    ''' <param name="cptFno"></param>
    ''' <param name="temFids"></param>
    ''' <remarks></remarks>
    Private Sub GetCurWallFids(ByVal wfno As Integer, ByVal wfid As Integer, ByVal cptFno As Integer, ByRef temFids() As Integer)
        ' Collects into temFids the ids on layer cptFno that the wall contains. A bounding-box
        ' query narrows the candidates, then WallContainDoor decides each one. temFids is appended
        ' to, not cleared, so callers pass Nothing to get only this wall's objects.
        Dim WallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        If WallObj Is Nothing Then
            Return
        End If

        Dim wallMbr As CadLib.MBRVar = New CadLib.MBRVar()
        GetMbrValue(WallObj, wallMbr)


        Dim Lfids() As Integer = Nothing
        ' The box query is a coarse filter. An object that overlaps the box but does not lie in
        ' the wall is rejected by WallContainDoor below.
        CadObj.GetLayerObj(cptFno, wallMbr.XMin, wallMbr.YMin, wallMbr.XMax, wallMbr.YMax, Lfids, True)
        If Lfids Is Nothing Then
            Return
        End If
        Dim otherWallObj As CadLib.GraphicsBlock
        For temp1 As Integer = 0 To Lfids.Length - 1
            otherWallObj = CadObj.GetObjValue(cptFno, Lfids(temp1))
            If WallContainDoor(WallObj, otherWallObj) Then

                ' The array grows by one slot per match (ReDim Preserve to the old length), so
                ' three matches leave a three-element array in query order.
                If temFids Is Nothing Then
                    ReDim temFids(0)
                Else
                    ReDim Preserve temFids(temFids.Length)
                End If

                temFids(temFids.Length - 1) = Lfids(temp1)
            End If
        Next
    End Sub


    ''' <summary>
    ''' 获取当前墙体一侧的门垛
    ''' </summary>
    ''' <param name="wfno"></param>
    ''' <param name="wfid"></param>
    ''' <param name="mcdFids"></param>
    ''' <remarks></remarks>
    Private Sub GetCurWallMfid(ByVal wfno As Integer, ByVal wfid As Integer, ByRef mcdFids() As Integer)
        ' Performs the same collection as GetCurWallFids, but fixed to the door layer and using
        ' the double-precision bounding box. A PolyLineBlock wall uses its own DblMbr; any other
        ' wall is cast to ArcBlock for it.
        Dim WallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        Dim wallMbr As CadLib.MBRDoubleVar = New CadLib.MBRDoubleVar()
        Dim Mfids() As Integer = Nothing
        If TypeOf WallObj Is PolyLineBlock Then
            wallMbr = DirectCast(WallObj, PolyLineBlock).DblMbr
            CadObj.GetLayerObj(GetRealCNO(DoorClass.MCNO), wallMbr.XMin, wallMbr.YMin, wallMbr.XMax, wallMbr.YMax, Mfids, True)
            If Mfids Is Nothing Then
                Return
            End If
        Else
            wallMbr = DirectCast(WallObj, CadLib.ArcBlock).DblMbr
            CadObj.GetLayerObj(GetRealCNO(DoorClass.MCNO), wallMbr.XMin, wallMbr.YMin, wallMbr.XMax, wallMbr.YMax, Mfids, True)
            If Mfids Is Nothing Then
                Return
            End If
        End If

        Dim MCDObj As CadLib.GraphicsBlock
        For temp1 As Integer = 0 To Mfids.Length - 1
            MCDObj = CadObj.GetObjValue(GetRealCNO(DoorClass.MCNO), Mfids(temp1))
            If WallContainDoor(WallObj, MCDObj) Then

                If mcdFids Is Nothing Then
                    ReDim mcdFids(0)
                Else
                    ReDim Preserve mcdFids(mcdFids.Length)
                End If

                mcdFids(mcdFids.Length - 1) = Mfids(temp1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 门图元偏移
    ''' </summary>
    ''' <param name="dfno"></param>
    ''' <param name="dfid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub DoorCptOff(ByVal dfno As Integer, ByVal dfid As Integer, ByVal offLen As Double, ByVal outPt As PointDouble)
        '获得门跟窗的宽度
        Dim doorRec As New CadLib.GraphyRec()
        Dim curCptObj As CadLib.GraphicsBlock


        ' The door width comes from the record's type, not from the drawn geometry, so a rebuilt
        ' arc door keeps its nominal width.
        curCptObj = CadObj.GetObjValue(dfno, dfid, doorRec)
        Dim curDoorwidth As Integer = Func.GraphySizeClass.GetDoorWidth(doorRec.type)
        ' A straight door is moved rigidly. Its three layers (dfno, dfno+1 and dfno+2) are copied
        ' offLen along the direction between outPt and its foot on the door line, then the
        ' originals are deleted.
        If TypeOf curCptObj Is PolyLineBlock Then
            '垂直于墙体的那一段
            Dim linePs() As Int32 = New Integer(3) {}
            ' cenpt is the foot of the perpendicular from outPt onto the door's first segment.
            ' Mang therefore runs across the wall line, and the copy moves straight across it.
            Dim cenpt As PointDouble = NormalLineInterSect(outPt, DirectCast(curCptObj, PolyLineBlock).ps(0), DirectCast(curCptObj, PolyLineBlock).ps(1))
            Dim Mang As Double = GetLineAngle(outPt, cenpt)
            linePs(0) = dfno
            linePs(1) = dfno + 1
            linePs(2) = dfno + 2

            '移动图元
            AreaCopyClass.AreaCopy(CadObj, linePs, dfid, offLen, Mang)
            '删除图元
            MoveCPTClass.DeleteObj(CadObj, linePs, dfid)
        Else
            '获得墙体旧半径
            Dim Radius As Double = 0
            '获得墙体新半径
            Dim newRadius As Double = 0
            '获得门宽弧线所占弧度
            Dim PartAngle As Double = 0
            '获得门宽弧线起始角度
            Dim StartAngle As Double = 0
            '获得门宽弧线结束角度
            Dim EndAngle As Double = 0
            '获得门的墙体外圆弧点
            Dim OutDoorArcps() As PointDouble
            Dim InnerDoorObj As CadLib.GraphicsBlock = CadObj.GetObjValue(dfno + 1, dfid)
            Dim InUniObj As New CadLib.UnionBlock
            '墙硬外圆弧
            Dim arc1Ps(1) As PointDouble

            ' data is walked from 1 to Count. The first polyline in the union at dfno+1 supplies
            ' the two points later compared with the new radius to decide which way the third
            ' point extends.
            For i As Integer = 1 To CType(InnerDoorObj, UnionBlock).data.Count
                If TypeOf CType(InnerDoorObj, UnionBlock).data(i) Is PolyLineBlock Then
                    arc1Ps(0) = DirectCast(CType(InnerDoorObj, UnionBlock).data(i), PolyLineBlock).ps(0)
                    arc1Ps(1) = DirectCast(CType(InnerDoorObj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Exit For
                End If
            Next
            Dim Center As New PointDouble()
            Dim MCDArcps() As PointDouble = Nothing
            Radius = 0
            Dim newCenter As New PointDouble()
            Dim CITPs() As PointDouble = Nothing
            Dim NewArcRadius As Double = 0
            Dim OldArcRadius As Double = 0
            Center = GetOriginPtByMbr(DirectCast(curCptObj, ArcBlock).DblMbr)
            Radius = GetRadiusByMbr(DirectCast(curCptObj, ArcBlock).DblMbr)
            ' This is the side test: outPt farther from the centre than the radius means the
            ' offset goes outward. Example: radius 3000, offLen 240 and outPt 3500 from the centre
            ' give 3240; outPt 2500 away gives 2760.
            If CalcDistance(Center, outPt) > Radius Then
                Radius = Radius + offLen
            Else
                Radius = Radius - offLen
            End If
            newCenter = New PointDouble()
            ReDim CITPs(1)
            DirectCast(curCptObj, ArcBlock).GetBegEndPoint(CITPs(0), CITPs(1))
            ' The foot of the perpendicular from the centre onto the chord between the arc ends
            ' lies on the chord's bisector. StartAngle therefore points at the middle of the old
            ' arc, and the door is re-centred there.
            newCenter = NormalLineInterSect(Center, CITPs(0), CITPs(1))
            StartAngle = GetLineAngle(newCenter, Center)
            ' PartAngle is the angle the door width spans on the new radius, so the opening keeps
            ' its length rather than its angle. Example: width 900 at radius 3240 gives
            ' 900*360/(2*PI*3240), about 15.92 degrees, or 7.96 each side of StartAngle.
            PartAngle = GetArcAngleByLength(Radius, curDoorwidth)
            Dim DbStartAng As Double = StartAngle - PartAngle / 2
            EndAngle = StartAngle + PartAngle / 2
            ReDim MCDArcps(1)
            GetArcTowPs(Center, Radius, DbStartAng, EndAngle, MCDArcps)

            ReDim OutDoorArcps(2)
            OutDoorArcps(0) = MCDArcps(0)
            OutDoorArcps(1) = MCDArcps(1)
            ' OldArcRadius holds an angle here: the direction from the first opening end to the
            ' centre, along which the third point is extended.
            OldArcRadius = GetLineAngle(OutDoorArcps(0), Center)
            ' If either stored point lies more than 1 unit beyond the new radius, the third point
            ' goes curDoorwidth one way along that radial line; otherwise it goes the same
            ' distance the other way.
            If CalcDistance(Center, arc1Ps(0)) - Radius > 1 OrElse CalcDistance(Center, arc1Ps(1)) - Radius > 1 Then
                OutDoorArcps(2) = GetExtendPt(OutDoorArcps(0), OldArcRadius, curDoorwidth)
            Else
                OutDoorArcps(2) = GetExtendPt(OutDoorArcps(0), OldArcRadius, -curDoorwidth)
            End If
            ' EditArcM writes the rebuilt door under the same fid. It takes the door layer from
            ' GetRealCNO rather than from dfno.
            EditArcM(OutDoorArcps, Center, Radius, GetRealCNO(DoorClass.MCNO), dfid, doorRec.type)
        End If
    End Sub

    ''' <summary>
    ''' 修改门垛
    ''' </summary>
    ''' <param name="Mps"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub EditApendM(ByVal Mps() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' Rebuilds a straight door from three points. Mps(0) is the centre of the swing arc, and
        ' Mps(1) and Mps(2) are the far ends of the two lines from it. The Mps(0)-Mps(1) line goes
        ' on fno, the arc and the bent polyline go on fno+1, and the label goes on fno+2.
        Dim curFcaption As New CadLib.GraphyRec()
        curFcaption.fid = fid
        curFcaption.type = type
        curFcaption.caption = GetNameByType(type)

        EditLine(fno, curFcaption, CadObj, Mps(0), Mps(1))

        ' The radius is stored in an Integer, so the distance is rounded to a whole unit before
        ' the arc is built.
        Dim arcRadius As Integer = CalcDistance(Mps(0), Mps(1))
        '计算墙上，墙下面弧线的起始角度，结束角度，这个地方要算清楚，是起始角度相同还是结束角度相同
        Dim LineAngle1 As Double = GetLineAngle(Mps(2), Mps(0))
        Dim LineAngle2 As Double = GetLineAngle(Mps(1), Mps(0))
        Dim MinAngle As Double = 0
        ' MinAngle picks which line direction the 90-degree arc starts from. When the gap is under
        ' 93 degrees, the smaller angle starts it; a larger gap means the pair straddles 0
        ' degrees, so the larger angle starts it. Example: 10 and 95 give an arc from 10 to 100;
        ' 350 and 80 differ by 270, so the arc runs from 350 to 440.
        If LineAngle1 > LineAngle2 Then
            If LineAngle1 - LineAngle2 < 93 Then
                MinAngle = LineAngle2
            Else
                MinAngle = LineAngle1
            End If
        Else
            If LineAngle2 - LineAngle1 < 93 Then
                MinAngle = LineAngle1
            Else
                MinAngle = LineAngle2
            End If
        End If
        Dim outArc(0) As ArcBlock
        Dim InnerArc(0) As PolyLineBlock
        outArc(0) = ArcObj(Mps(0), arcRadius, MinAngle, MinAngle + 90)
        Dim Linepts(2) As PointDouble
        Linepts(0) = Mps(1)
        Linepts(1) = Mps(0)
        Linepts(2) = Mps(2)
        InnerArc(0) = LineObj(Linepts)
        EditUnion(fno + 1, curFcaption, CadObj, InnerArc, outArc)
        Dim fontMIdPoint As New PointDouble
        ' The label sits midway between Mps(1) and Mps(2).
        fontMIdPoint.X = (Mps(2).X + Mps(1).X) / 2
        fontMIdPoint.Y = (Mps(2).Y + Mps(1).Y) / 2
        EditFont(fno + 2, curFcaption.fid, curFcaption.type, CadObj, fontMIdPoint, fontMIdPoint, curFcaption.caption)
    End Sub

    ''' <summary>
    ''' 圆弧门垛修改
    ''' </summary>
    ''' <param name="ArcMps"></param>
    ''' <param name="Orig"></param>
    ''' <param name="radius"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Public Sub EditArcM(ByVal ArcMps() As PointDouble, ByVal Orig As PointDouble, ByVal radius As Double, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' Rebuilds an arc door from three points. ArcMps(0) is the swing centre, ArcMps(1) is the
        ' other opening end on the wall arc, and ArcMps(2) is the extended tip. Orig and radius
        ' describe the wall arc the opening follows.
        Dim curFcaption As New CadLib.GraphyRec()
        curFcaption.fid = fid
        curFcaption.type = type
        curFcaption.caption = GetNameByType(type)
        ' The swing radius is the chord from ArcMps(0) to ArcMps(1). For points built by
        ' DoorCptOff, this is close to the door width.
        Dim ArcRadius As Double = CalcDistance(ArcMps(0), ArcMps(1))
        Dim StartAngle As Double = 0
        Dim TowLineAngle As Double = GetTowLinesAngle(ArcMps(1), ArcMps(2), ArcMps(0))
        ' The start leg is chosen by which side of 180 the returned angle falls on. A reflex value
        ' is folded to 360 minus itself, so the sweep never exceeds 180 degrees. Example: 270
        ' becomes a 90-degree sweep starting from the ArcMps(2) direction.
        If TowLineAngle < 180 Then
            StartAngle = GetLineAngle(ArcMps(1), ArcMps(0))
        Else
            StartAngle = GetLineAngle(ArcMps(2), ArcMps(0))
        End If
        If TowLineAngle > 180 Then
            TowLineAngle = 360 - TowLineAngle
        End If
        Dim outArc(1) As CadLib.ArcBlock
        outArc(0) = ArcObj(ArcMps(0), ArcRadius, StartAngle, StartAngle + TowLineAngle)
        ' The same rule picks the start of the arc around Orig between the two opening ends. That
        ' arc is written to fno and also added to the union, so both layers show the same curve.
        Dim ArcLineAngle As Double = GetTowLinesAngle(ArcMps(0), ArcMps(1), Orig)
        If ArcLineAngle < 180 Then
            StartAngle = GetLineAngle(ArcMps(0), Orig)
        Else
            StartAngle = GetLineAngle(ArcMps(1), Orig)
        End If
        If ArcLineAngle > 180 Then
            ArcLineAngle = 360 - ArcLineAngle
        End If
        EditArc(fno, curFcaption, CadObj, Orig, radius, StartAngle, StartAngle + ArcLineAngle)
        outArc(1) = ArcObj(Orig, radius, StartAngle, StartAngle + ArcLineAngle)
        Dim lineArr(0) As PolyLineBlock
        lineArr(0) = LineObj(ArcMps(0), ArcMps(2))
        ' The union on fno+1 holds the straight line from ArcMps(0) to ArcMps(2), plus the swing
        ' arc and the wall-side arc.
        EditUnion(fno + 1, curFcaption, CadObj, lineArr, outArc)
        Dim fontMIdPoint As New PointDouble
        fontMIdPoint.X = (ArcMps(2).X + ArcMps(1).X) / 2
        fontMIdPoint.Y = (ArcMps(2).Y + ArcMps(1).Y) / 2
        EditFont(fno + 2, fid, type, CadObj, fontMIdPoint, fontMIdPoint, curFcaption.caption)
    End Sub

    ''' <summary>
    ''' 窗图元偏移--图元修改的时候是修改墙体的时候需要注意外圆的情况
    ''' </summary>
    ''' <param name="winFno"></param>
    ''' <param name="winFid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub WinCptOff(ByVal winFno As Integer, ByVal winFid As Integer, ByVal offLen As Double, ByVal outPt As PointDouble)
        '获得门跟窗的宽度
        Dim dWrec As New CadLib.GraphyRec()
        Dim wincptObj As CadLib.GraphicsBlock
        ' Handles a window: straight windows are copied across and deleted like doors, while arc
        ' windows are rebuilt from the shifted arcs of their union.
        wincptObj = CadObj.GetObjValue(winFno, winFid, dWrec)
        Dim winWidth As Integer = Func.GraphySizeClass.GetDoorWidth(dWrec.type)
        Dim cenpt As New PointDouble
        If TypeOf wincptObj Is PolyLineBlock Then
            '垂直于墙体的那一段
            cenpt = NormalLineInterSect(outPt, DirectCast(wincptObj, PolyLineBlock).ps(0), DirectCast(wincptObj, PolyLineBlock).ps(1))
            Dim Mang As Double = GetLineAngle(outPt, cenpt)
            Dim linePs(3) As Int32
            linePs(0) = winFno
            linePs(1) = winFno + 1
            linePs(2) = winFno + 2
            '移动图元
            AreaCopyClass.AreaCopy(CadObj, linePs, winFid, offLen, Mang)
            '删除图元
            MoveCPTClass.DeleteObj(CadObj, linePs, winFid)
        Else
            '获得墙体旧半径
            Dim Radius As Double = 0
            '获得墙体新半径
            Dim newRadius As Double = 0
            '获得门宽弧线所占弧度
            Dim PartAngle As Double = 0
            '获得门宽弧线起始角度
            Dim StartAngle As Double = 0
            '获得门宽弧线结束角度
            Dim EndAngle As Double = 0
            Dim Center As New PointDouble
            Dim InArcps() As PointDouble = Nothing
            Dim inPointIndex As Integer = 0
            Dim CITPs() As PointDouble = Nothing
            Dim NewArcRadius As Double = 0
            Dim OldArcRadius As Double = 0
            Center = GetOriginPtByMbr(DirectCast(wincptObj, ArcBlock).DblMbr)
            Radius = GetRadiusByMbr(DirectCast(wincptObj, ArcBlock).DblMbr)
            ' The side test against the window's own radius decides whether offLen is added or
            ' subtracted.
            If CalcDistance(Center, outPt) > Radius Then
                Radius = Radius + offLen
            Else
                Radius = Radius - offLen
            End If

            ' NewArcRadius keeps the shifted main radius, because Radius is reused for each inner
            ' arc below.
            NewArcRadius = Radius

            ReDim CITPs(1)
            DirectCast(wincptObj, ArcBlock).GetBegEndPoint(CITPs(0), CITPs(1))
            Dim newCenter As New PointDouble
            newCenter = NormalLineInterSect(Center, CITPs(0), CITPs(1))
            StartAngle = GetLineAngle(newCenter, Center)
            ' The window width is converted to degrees on the new radius and centred on
            ' StartAngle, as for doors.
            PartAngle = GetArcAngleByLength(Radius, winWidth)
            Dim DbStartAng As Double = StartAngle - PartAngle / 2
            EndAngle = StartAngle + PartAngle / 2
            Dim innerWinObj As CadLib.GraphicsBlock = CadObj.GetObjValue(winFno + 1, winFid)
            Dim InUniObj As New CadLib.UnionBlock
            ReDim InArcps(7)
            ReDim CITPs(1)
            inPointIndex = 0
            ' Each arc child of the union at winFno+1 is shifted by offLen according to which side
            ' of it outPt lies, then cut to the same angular range. Its two ends fill the next
            ' pair in InArcps, which has room for four arcs (eight points).
            For i As Integer = 1 To CType(innerWinObj, UnionBlock).data.Count
                If TypeOf CType(innerWinObj, UnionBlock).data(i) Is ArcBlock Then
                    Radius = GetRadiusByMbr(DirectCast(CType(innerWinObj, UnionBlock).data(i), ArcBlock).DblMbr)
                    If CalcDistance(Center, outPt) > Radius Then
                        Radius = Radius + offLen
                    Else
                        Radius = Radius - offLen
                    End If
                    GetArcTowPs(Center, Radius, DbStartAng, EndAngle, CITPs)
                    InArcps(inPointIndex) = CITPs(0)
                    InArcps(inPointIndex + 1) = CITPs(1)
                    inPointIndex = inPointIndex + 2
                End If
            Next
            ' EditArcC redraws the main arc at NewArcRadius and rebuilds the union and label from
            ' the collected points.
            EditArcC(InArcps, Center, NewArcRadius, winFno, winFid, dWrec.type)
        End If
    End Sub

    ''' <summary>
    ''' 编辑并且修改图元属性属性，一个门有一个表示的信息
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Private Function EditDoorParam(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim layId As Integer, itemId As Integer, SizeId As Integer
        Dim rec As New CadLib.GraphyRec
        ' Reads the record status and splits it into ids through LayParamClass. It then inserts a
        ' new item row that keeps dId and rotId while passing zero for the two middle values, and
        ' returns the new item id.
        CadObj.GetRecByfid(fno, fid, rec)
        Dim status As Integer = rec.status
        layId = 0
        SizeId = 0
        itemId = 0
        Dim rotId As Integer = 0
        Dim scaleId As Integer = 0
        Dim dId As Integer = 0
        LayParamClass.Getlay_cpt_itemIds(status, dId, SizeId, scaleId, rotId)
        itemId = LayParamClass.GetLay_cpt_itemNextId
        LayParamClass.Insertlay_cpt_item(itemId, dId, 0, 0, rotId)
        Return itemId
    End Function

    ''' <summary>
    ''' 重画圆弧墙体
    ''' </summary>
    ''' <param name="ArcPs"></param>
    ''' <param name="Orig"></param>
    ''' <param name="r"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Private Sub EditArcC(ByVal ArcPs() As PointDouble, ByVal Orig As PointDouble, ByVal r As Double, ByVal fno As Int32, ByVal fid As Int32, ByVal type As Int32)
        '弧线
        Dim outArc(3) As CadLib.ArcBlock
        Dim innerArc() As CadLib.PolyLineBlock
        ' ArcPs holds pairs of arc ends: (0,1), (2,3), (4,5) and (6,7). The angular start and span
        ' come from the first pair around Orig and are reused for every arc, so all four arcs
        ' share one range and differ only in radius.
        Dim OuterAng As Double = GetTowLinesAngle(ArcPs(0), ArcPs(1), Orig) '圆心角角度
        Dim ExpandAng As Double = GetLineAngle(ArcPs(0), Orig)
        Dim arcr As Double = 0
        arcr = CalcDistance(Orig, ArcPs(0))
        outArc(0) = ArcObj(Orig, arcr, ExpandAng, ExpandAng + OuterAng)
        arcr = CalcDistance(Orig, ArcPs(2))
        outArc(1) = ArcObj(Orig, arcr, ExpandAng, ExpandAng + OuterAng)
        arcr = CalcDistance(Orig, ArcPs(4))
        outArc(2) = ArcObj(Orig, arcr, ExpandAng, ExpandAng + OuterAng)
        arcr = CalcDistance(Orig, ArcPs(6))
        outArc(3) = ArcObj(Orig, arcr, ExpandAng, ExpandAng + OuterAng)
        Dim max As Double = CalcDistance(Orig, ArcPs(0))
        Dim min As Double = CalcDistance(Orig, ArcPs(0))
        Dim Ret As Double = 0
        ' Only even indices are scanned, one point per arc, to find the innermost and outermost
        ' radii. Example: radii 2880, 2940, 3060 and 3120 give a min of 2880 and a max of 3120.
        For i As Integer = 2 To ArcPs.Length - 1 Step 2
            Ret = CalcDistance(Orig, ArcPs(i))
            If Ret > max Then
                max = Ret
            End If
            If Ret < min Then
                min = Ret
            End If
        Next
        ReDim innerArc(1)
        Dim t1 As PointDouble
        Dim t2 As PointDouble

        ' Two radial lines close the band from min to max, at the start angle and at the end
        ' angle.
        t1 = GetExtendPt(Orig, ExpandAng, min)
        t2 = GetExtendPt(Orig, ExpandAng, max)
        innerArc(0) = LineObj(t1, t2)
        t1 = GetExtendPt(Orig, ExpandAng + OuterAng, min)
        t2 = GetExtendPt(Orig, ExpandAng + OuterAng, max)
        innerArc(1) = LineObj(t1, t2)
        Dim rec As CadLib.GraphyRec = New CadLib.GraphyRec()
        rec.fid = fid
        rec.type = type
        rec.caption = GetNameByType(type)
        ' The union, the main arc at r and the arc label are written to fno+1, fno and fno+2. The
        ' label uses arcr, which at this point is the radius taken from ArcPs(6).
        EditUnion(fno + 1, rec, CadObj, innerArc, outArc)
        EditArc(fno, rec, CadObj, Orig, r, ExpandAng, ExpandAng + OuterAng)
        EditArcFont(fno + 2, rec, CadObj, Orig, arcr, ExpandAng, ExpandAng + OuterAng)

    End Sub

    ''' <summary>
    ''' 洞图元偏移
    ''' </summary>
    ''' <param name="hfno"></param>
    ''' <param name="hfid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub HoleCptOff(ByVal hfno As Integer, ByVal hfid As Integer, ByVal offLen As Double, ByVal outPt As PointDouble)
        Dim dWrec As New CadLib.GraphyRec()
        Dim HoleObj As CadLib.GraphicsBlock
        ' Handles a hole the same way as a window: width comes from the record type, a straight
        ' hole is copied across and deleted, and an arc hole is rebuilt through EditArcC.
        HoleObj = CadObj.GetObjValue(hfno, hfid, dWrec)
        Dim HoleWidth As Integer = Func.GraphySizeClass.GetDoorWidth(dWrec.type)
        If TypeOf HoleObj Is PolyLineBlock Then
            '垂直于墙体的那一段
            Dim cenpt As New PointDouble
            cenpt = NormalLineInterSect(outPt, DirectCast(HoleObj, PolyLineBlock).ps(0), DirectCast(HoleObj, PolyLineBlock).ps(1))
            Dim Mang As Double = GetLineAngle(outPt, cenpt)
            Dim linePs(3) As Int32
            linePs(0) = hfno
            linePs(1) = hfno + 1
            linePs(2) = hfno + 2
            '移动图元
            AreaCopyClass.AreaCopy(CadObj, linePs, hfid, offLen, Mang)
            '删除图元
            MoveCPTClass.DeleteObj(CadObj, linePs, hfid)
        Else
            '获得墙体旧半径
            Dim Radius As Double = 0
            '获得墙体新半径
            Dim newRadius As Double = 0
            '获得门宽弧线所占弧度
            Dim PartAngle As Double = 0
            '获得门宽弧线起始角度
            Dim StartAngle As Double = 0
            '获得门宽弧线结束角度
            Dim EndAngle As Double = 0
            Dim Center As New PointDouble
            Dim InArcps() As PointDouble = Nothing
            Dim inPointIndex As Integer = 0
            Dim CITPs() As PointDouble = Nothing
            Dim NewArcRadius As Double = 0
            Dim OldArcRadius As Double = 0
            Center = GetOriginPtByMbr(DirectCast(HoleObj, ArcBlock).DblMbr)
            Radius = GetRadiusByMbr(DirectCast(HoleObj, ArcBlock).DblMbr)
            If CalcDistance(Center, outPt) > Radius Then
                Radius = Radius + offLen
            Else
                Radius = Radius - offLen
            End If
            NewArcRadius = Radius
            Dim newCenter As New PointDouble
            ReDim CITPs(1)
            DirectCast(HoleObj, ArcBlock).GetBegEndPoint(CITPs(0), CITPs(1))
            newCenter = NormalLineInterSect(Center, CITPs(0), CITPs(1))
            StartAngle = GetLineAngle(newCenter, Center)
            PartAngle = GetArcAngleByLength(Radius, HoleWidth)
            Dim DbStartAng As Double = StartAngle - PartAngle / 2
            EndAngle = StartAngle + PartAngle / 2
            Dim innerHoleObj As CadLib.GraphicsBlock = CadObj.GetObjValue(hfno + 1, hfid)
            Dim InUniObj As New CadLib.UnionBlock
            ReDim InArcps(7)
            ReDim CITPs(1)
            inPointIndex = 0
            ' As for windows, each arc child of the union at hfno+1 is shifted on its own side and
            ' trimmed to the hole's angular range, filling InArcps two points at a time.
            For i As Integer = 1 To CType(innerHoleObj, UnionBlock).data.Count
                If TypeOf CType(innerHoleObj, UnionBlock).data(i) Is ArcBlock Then
                    Radius = GetRadiusByMbr(DirectCast(CType(innerHoleObj, UnionBlock).data(i), ArcBlock).DblMbr)
                    If CalcDistance(Center, outPt) > Radius Then
                        Radius = Radius + offLen
                    Else
                        Radius = Radius - offLen
                    End If
                    GetArcTowPs(Center, Radius, DbStartAng, EndAngle, CITPs)
                    InArcps(inPointIndex) = CITPs(0)
                    InArcps(inPointIndex + 1) = CITPs(1)
                    inPointIndex = inPointIndex + 2
                End If
            Next
            EditArcC(InArcps, Center, NewArcRadius, hfno, hfid, dWrec.type)
        End If
    End Sub

    ''' <summary>
    ''' 楼梯偏移
    ''' </summary>
    ''' <param name="wfid"></param>
    ''' <param name="lfno"></param>
    ''' <param name="lfid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub LCptOff(ByVal wfid As Int32, ByVal lfno As Integer, ByVal lfid As Integer, ByVal offLen As Double, ByVal outPt As PointDouble)
        '对楼梯的修改是基于墙体线的位置，而非修改墙体
        Dim dWrec As New CadLib.GraphyRec()
        Dim LObj As CadLib.GraphicsBlock
        ' A stair that is missing from its layer is skipped.
        LObj = CadObj.GetObjValue(lfno, lfid, dWrec)
        If LObj Is Nothing Then
            Return
        End If
        ' A straight stair is moved rigidly across the wall line: its three layers are copied by
        ' offLen and the originals deleted.
        If TypeOf LObj Is PolyLineBlock Then
            '垂直于墙体的那一段
            Dim cenpt As New PointDouble
            cenpt = NormalLineInterSect(outPt, DirectCast(LObj, PolyLineBlock).ps(0), DirectCast(LObj, PolyLineBlock).ps(1))
            Dim Mang As Double = GetLineAngle(outPt, cenpt)
            Dim linePs(3) As Int32
            linePs(0) = lfno
            linePs(1) = lfno + 1
            linePs(2) = lfno + 2
            '移动图元
            AreaCopyClass.AreaCopy(CadObj, linePs, lfid, offLen, Mang)
            '删除图元
            MoveCPTClass.DeleteObj(CadObj, linePs, lfid)
        Else
            Dim Angle As Double = 0
            Dim StartAngle As Double = 0
            Dim EndAngle As Double = 0
            ' Wall thickness is read by the wall's fid on RealQCNO; half of it becomes the band
            ' half-width passed to EditArcL.
            Dim wPly As Integer = GetWallPlyByFid(RealQCNO, wfid)
            Dim wCenter As New PointDouble()
            Dim wOldRadius As Double = 0
            Dim wNewRadius As Double = 0
            Dim AngIntos As Double = 0
            wCenter = GetOriginPtByMbr(DirectCast(LObj, ArcBlock).DblMbr)
            wOldRadius = GetRadiusByMbr(DirectCast(LObj, ArcBlock).DblMbr)
            If CalcDistance(wCenter, outPt) > wOldRadius Then
                wOldRadius = wOldRadius + offLen
            Else
                wOldRadius = wOldRadius - offLen
            End If
            Dim CIT As New PointDouble

            Dim ArcPts(1) As PointDouble
            DirectCast(LObj, ArcBlock).GetBegEndPoint(ArcPts(0), ArcPts(1))
            CIT = NormalLineInterSect(wCenter, ArcPts(0), ArcPts(1))
            StartAngle = GetLineAngle(CIT, wCenter)
            ' The stair arc keeps its drawn length: CalcLen is converted to Integer and turned
            ' into degrees on the shifted radius. Example: a length of 1000 moved from radius 2000
            ' to 2240 spans about 25.58 degrees.
            Angle = GetArcAngleByLength(wOldRadius, CInt(DirectCast(LObj, ArcBlock).CalcLen()))
            Dim DbStartAng As Double = StartAngle - Angle / 2
            EndAngle = StartAngle + Angle / 2
            ' wPly / 2 is a Double converted to the Integer parameter, so a thickness of 240 gives
            ' 120.
            EditArcL(wCenter, wOldRadius, DbStartAng, EndAngle, wPly / 2, lfno, lfid, dWrec.type)
        End If
    End Sub

    ''' <summary>
    ''' 绘制圆弧墙体
    ''' </summary>
    ''' <param name="Originpt"></param>
    ''' <param name="Radius"></param>
    ''' <param name="startAngle"></param>
    ''' <param name="EndAngle"></param>
    ''' <param name="Ply"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Private Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' This helper deletes all three layers of the fid first and then adds them back, taking
        ' the pen code from the layer setting for the type.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        '图元对外的墙体壁厚
        Dim WallPly As Integer = 120
        '定义外围的墙体线条
        Dim outerWallLine() As PolyLineBlock
        Dim penCode As Integer
        Dim rec As CadLib.GraphyRec = New CadLib.GraphyRec()
        rec.fid = fid
        rec.type = type
        rec.caption = GetNameByType(type)
        penCode = GetLayPenCode(type)

        AddArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle, penCode)
        '外面用两条弧线
        ReDim outerWallLine(1)
        Dim oPs1() As PointDouble = Nothing
        Dim oPs2() As PointDouble = Nothing

        ' The band is bounded by arcs at Radius - Ply and Radius + Ply, joined at both ends by
        ' straight lines between matching endpoints. Example: Radius 2240 and Ply 120 give arcs at
        ' 2120 and 2360.
        GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, oPs1)
        GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, oPs2)
        outerWallLine(0) = LineObj(oPs1(0), oPs2(0))
        outerWallLine(1) = LineObj(oPs1(1), oPs2(1))
        Dim outerWallArc(1) As CadLib.ArcBlock
        outerWallArc(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
        outerWallArc(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
        AddUnion(fno + 1, rec, CadObj, outerWallLine, outerWallArc, penCode, 0)
        AddArcFont(fno + 2, rec, CadObj, Originpt, Radius, startAngle, EndAngle, Ply, penCode)
    End Sub

    ''' <summary>
    ''' 获取弧度
    ''' </summary>
    ''' <param name="Radius"></param>
    ''' <param name="Length"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcAngleByLength(ByVal Radius As Double, ByVal Length As Integer) As Double
        ' Returns degrees, not radians: the length's share of the circumference, times 360.
        ' Example: Length 1000 at Radius 2000 gives 1000*360/(4000*PI), about 28.65.
        Return Length * 360 / (2 * Radius * PI)
    End Function

    Private Sub SetInitState()
        ' Step 1 limits picking to the four wall-related layers listed in CNOArry.
        ReDim CNOArry(3)
        CNOArry(0) = RealQCNO
        CNOArry(1) = RealQCNO1
        CNOArry(2) = RealQCNO2
        CNOArry(3) = RealQFCNO
        SettipMsg("墙体偏移", 1, TipType.Primary, ToolInfo.None, CursorType.Select, CNOArry)
        ' Clearing the traced points and the selection, together with the two fields below, makes
        ' the next left click a fresh pick.
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        DirecFlag = False
        stepcount = 0
    End Sub

    ''' <summary>
    ''' 获得从墙上的方向,进行重新偏移
    ''' </summary>
    ''' <param name="wLine"></param>
    ''' <param name="temwfid"></param>
    ''' <param name="offLen"></param>
    ''' <param name="outPt"></param>
    ''' <remarks></remarks>
    Private Sub CurWallChange(ByVal wLine As CadLib.GraphicsBlock, ByVal temwfid() As Int32, ByVal offLen As Double, ByVal outPt As PointDouble)
        ' Adjusts the walls found by GetOffwallCurWall so they stay joined to the offset wall.
        ' Only a straight offset wall is handled here.
        If temwfid Is Nothing Then
            Return
        End If
        Dim Ang As Double
        Dim flag As Integer
        If TypeOf wLine Is PolyLineBlock Then
            Dim ret As Integer = 0
            Dim i As Integer
            For i = 0 To temwfid.Length - 1
                Dim curWObj As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO, temwfid(i))
                If curWObj Is Nothing Then
                    Continue For
                End If
                ' flag records which end of the neighbour touches an end of the moved wall: 0 for
                ' its ps(0), 1 for its ps(1). WallOffChange moves that end.
                For j As Integer = 0 To DirectCast(wLine, PolyLineBlock).ps.Length - 1
                    If IsSamePoint(DirectCast(wLine, PolyLineBlock).ps(j), DirectCast(curWObj, PolyLineBlock).ps(0)) Then
                        flag = 0
                    ElseIf IsSamePoint(DirectCast(wLine, PolyLineBlock).ps(j), DirectCast(curWObj, PolyLineBlock).ps(1)) Then
                        flag = 1
                    End If
                Next
                ' EnsurDirectAngle gives a direction from the wall's two ends and outPt. The same
                ' angle is used for every neighbour.
                Ang = EnsurDirectAngle(DirectCast(wLine, PolyLineBlock).ps(0), DirectCast(wLine, PolyLineBlock).ps(1), outPt)
                Dim rec As CadLib.GraphyRec = New CadLib.GraphyRec
                CadObj.GetRecByfid(RealQCNO, temwfid(i), rec)
                WallOffChange(RealQCNO, temwfid(i), offLen, Ang, rec.type, flag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 墙体第二步偏移
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="OffLength"></param>
    ''' <param name="Ang"></param>
    ''' <remarks></remarks>
    Private Sub WallOffChange(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal Ang As Double, ByVal type As Integer, ByVal flag As Integer)
        Dim outCptObj As CadLib.GraphicsBlock
        Dim inCptObj3 As CadLib.GraphicsBlock
        Dim inCptObj1 As CadLib.GraphicsBlock
        Dim inCptObj2 As CadLib.GraphicsBlock
        Dim inPenCode As Integer
        Dim outPenCode As Integer
        Dim inpenCode1 As Integer = 0
        Dim inpenCode2 As Integer = 0
        Dim inpenCode3 As Integer = 0
        Dim curRec As New CadLib.GraphyRec()
        ' Redraws one neighbouring wall with the end named by flag moved along Ang; GetExtendPt
        ' receives the negated OffLength. The pen codes of the four layers are read first, with
        ' the outer pen code as fallback, because MyBase.Delete removes them.
        outCptObj = CadObj.GetObjValue(fno, fid, curRec)
        If outCptObj Is Nothing Then
            Return
        End If
        outPenCode = outCptObj.PenCode
        inPenCode = outCptObj.PenCode
        inpenCode1 = 0
        inpenCode2 = 0
        inpenCode3 = 0
        inCptObj1 = CadObj.GetObjValue(fno + 1, fid)
        If Not inCptObj1 Is Nothing Then
            inpenCode1 = inCptObj1.PenCode
        Else
            inpenCode1 = outPenCode
        End If
        inCptObj2 = CadObj.GetObjValue(fno + 2, fid)
        If Not inCptObj2 Is Nothing Then
            inpenCode2 = inCptObj2.PenCode
        Else
            inpenCode2 = outPenCode
        End If
        inCptObj3 = CadObj.GetObjValue(fno + 3, fid)
        If Not inCptObj3 Is Nothing Then
            inpenCode3 = inCptObj3.PenCode
        Else
            inpenCode3 = outPenCode
        End If
        '删除墙体图元
        MyBase.Delete(fno, fid)
        ' Only a straight neighbour is redrawn after the delete above.
        If TypeOf outCptObj Is PolyLineBlock Then
            Dim wLine As PolyLineBlock = outCptObj
            Dim Ptlist1 As PointDouble = wLine.ps(0)
            Dim Ptlist2 As PointDouble = wLine.ps(1)
            If flag = 0 Then
                Ptlist1 = GetExtendPt(Ptlist1, Ang, -OffLength)
            Else
                Ptlist2 = GetExtendPt(Ptlist2, Ang, -OffLength)
            End If

            ' If the moved end lands on the other end, the wall would have zero length. Nothing is
            ' drawn and the neighbour stays deleted, as with a 240-long neighbour shortened by
            ' 240.
            If IsSamePoint(Ptlist1, Ptlist2) Then
                Return
            End If
            ' The redraw keeps the fid, the passed type and the record's status.
            DrawEidtWall(fno, fid, Ptlist1, Ptlist2, type, curRec.status, inPenCode, inpenCode1, inpenCode2, inpenCode3)

        End If
    End Sub


    ''' <summary>
    ''' 获得当前墙体一侧的墙,准备墙体偏移需要一并偏移
    ''' </summary>
    ''' <param name="curWfno"></param>
    ''' <param name="curWfid"></param>
    ''' <param name="temWfid"></param>
    ''' <remarks></remarks>
    Private Sub GetOffwallCurWall(ByVal curWfno As Integer, ByVal curWfid As Integer, ByRef temWfid() As Integer)
        ' Finds walls on the same layer that meet a straight wall end-to-end at a right angle, so
        ' they can be stretched after the offset. For each end of the wall, candidates from a
        ' bounding-box query are counted when one of their ends coincides with it and the angle is
        ' within 0.1 degree of 90 or 270.
        Dim curWallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(curWfno, curWfid)
        If curWallObj Is Nothing Then
            Return
        End If

        Dim wallMbr As New CadLib.MBRVar()
        Dim minCptId As Integer

        If TypeOf curWallObj Is CadLib.PolyLineBlock Then
            GetMbrValue(curWallObj, wallMbr)
            Dim guestWallPs() As CadLib.PointDouble
            '获得在轴线左右两边的图元
            Dim WartFids() As Integer = Nothing
            ' The query box is the wall's own bounding box, so candidates are whatever GetLayerObj
            ' returns for that box on the same layer.
            CadObj.GetLayerObj(curWfno, wallMbr.XMin, wallMbr.YMin, wallMbr.XMax, wallMbr.YMax, WartFids, True)

            If WartFids Is Nothing Then
                Return
            End If

            guestWallPs = DirectCast(curWallObj, CadLib.PolyLineBlock).ps
            For i As Integer = 0 To guestWallPs.Length - 1
                Dim temNum As Integer = 0
                For j As Integer = 0 To WartFids.Length - 1
                    If Not WartFids(j) = curWfid Then
                        Dim WallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(curWfno, WartFids(j))
                        If WallObj Is Nothing Then
                            Continue For
                        End If
                        If TypeOf WallObj Is PolyLineBlock Then
                            Dim wallps() As CadLib.PointDouble = DirectCast(WallObj, PolyLineBlock).ps
                            '有点相同
                            If IsSamePoint(guestWallPs(i), wallps(0)) Then
                                Dim misAngle As Double
                                Dim misAngle1 As Double
                                misAngle = GetTowLinesAngle(wallps(1), guestWallPs(0), guestWallPs(1))
                                misAngle1 = GetTowLinesAngle(wallps(1), guestWallPs(1), guestWallPs(0))
                                ' Both orders of the wall's ends are tested, and 270 is accepted
                                ' alongside 90, so the test passes whichever way the returned
                                ' angle is measured.
                                If Abs(misAngle - 90) < 0.1 Or Abs(misAngle - 270) < 0.1 Or Abs(misAngle1 - 90) < 0.1 Or Abs(misAngle1 - 270) < 0.1 Then
                                    temNum = temNum + 1
                                    minCptId = WartFids(j)
                                End If
                            ElseIf IsSamePoint(guestWallPs(i), wallps(1)) Then
                                '有点相同
                                Dim misAngle As Double
                                Dim misAngle1 As Double
                                misAngle = GetTowLinesAngle(wallps(0), guestWallPs(0), guestWallPs(1))
                                misAngle1 = GetTowLinesAngle(wallps(0), guestWallPs(1), guestWallPs(0))
                                If Abs(misAngle - 90) < 0.1 Or Abs(misAngle - 270) < 0.1 Or Abs(misAngle1 - 90) < 0.1 Or Abs(misAngle1 - 270) < 0.1 Then
                                    temNum = temNum + 1
                                    minCptId = WartFids(j)
                                End If
                            End If
                        End If
                    End If
                Next
                ' A point shared by two perpendicular walls gives temNum 2, and a straight
                ' continuation gives 0; in both cases nothing is recorded for that end. When
                ' exactly one matches, minCptId is that wall's id.
                If temNum = 1 Then
                    If temWfid Is Nothing Then
                        ReDim temWfid(0)
                    Else
                        ReDim Preserve temWfid(temWfid.Length)
                    End If
                    temWfid(temWfid.Length - 1) = minCptId
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 偏移临时墙体
    ''' </summary>
    ''' <param name="temWallObj"></param>
    ''' <param name="fid"></param>
    ''' <param name="id"></param>
    ''' <param name="OffLength"></param>
    ''' <param name="outpt"></param>
    ''' <remarks></remarks>
    Private Sub TemWallOff(ByVal temWallObj As CadLib.GraphicsBlock, ByVal fid As Integer, ByVal id As Integer, ByVal OffLength As Double, ByVal outpt As PointDouble, ByVal type As Integer, ByVal pencode1 As Integer, ByVal pencode2 As Integer, ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        ' Draws the offset copy of a wall that has already been deleted, keeping its fid and type,
        ' the status passed as id, and the four pen codes.
        If temWallObj Is Nothing Then
            Return
        End If
        If TypeOf temWallObj Is PolyLineBlock Then
            Dim wallobj As PolyLineBlock = temWallObj
            Dim pt1 As PointDouble = wallobj.ps(0)
            Dim pt2 As PointDouble = wallobj.ps(1)
            ' GetLinePoint receives both ends, the distance and the side point. The ends as it
            ' leaves them are drawn under the same fid on RealQCNO.
            GetLinePoint(pt1, pt2, OffLength, outpt)
            DrawEidtWall(RealQCNO, fid, pt1, pt2, type, id, pencode1, pencode2, pencode3, pencode4)
        Else
            Dim arcWallObj As ArcBlock = temWallObj
            Dim center As PointDouble = GetOriginPtByMbr(arcWallObj.DblMbr)
            Dim Radius As Double = GetRadiusByMbr(arcWallObj.DblMbr)
            ' For an arc wall, the side test adds OffLength when outpt lies outside the radius and
            ' subtracts it otherwise.
            If CalcDistance(center, outpt) > Radius Then
                ' The stored angles are passed as 360 minus the end and 360 minus the start.
                ' Example: StartAng 30 and EndAng 120 are passed as 240 and 330.
                DrawEidtArcWall(RealQCNO, fid, center, Radius + OffLength, 360 - arcWallObj.EndAng, 360 - arcWallObj.StartAng, type, id, pencode1, pencode2, pencode3, pencode4)
            Else
                DrawEidtArcWall(RealQCNO, fid, center, Radius - OffLength, 360 - arcWallObj.EndAng, 360 - arcWallObj.StartAng, type, id, pencode1, pencode2, pencode3, pencode4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 将墙体偏移之后，墙壁上的门垛，门，窗，楼梯，坡道等一起偏移
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="OffLength"></param>
    ''' <remarks></remarks>
    Public Sub OffWall(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As PointDouble)
        Dim curRec As New CadLib.GraphyRec
        ' Offsets a single straight wall given by fno and fid, together with its door-layer and
        ' stair objects. Any other shape is left untouched.
        Dim WallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, curRec)
        If TypeOf WallObj Is PolyLineBlock Then
            '保存当前墙体
            Dim temwfid() As Int32 = Nothing
            ' temwfid is filled from the perpendicular neighbours while the wall still exists.
            GetOffwallCurWall(fno, fid, temwfid)
            '修改门垛
            MCDoff(fno, fid, OffLength, outpt)

            ' Unlike LeftClick, a missing companion layer here falls back to the pen code
            ' configured for the wall's type, not to the wall's own pen code.
            Dim outpenCode1 As Int32 = Func.DBOperationClass.GetLayPenCode(curRec.type)
            Dim outpenCode As Integer
            Dim inPenCode1 As Integer = 0
            Dim inpenCode2 As Integer = 0
            Dim inpenCode3 As Integer = 0
            Dim curInObj1 As CadLib.GraphicsBlock
            Dim curInObj2 As CadLib.GraphicsBlock
            Dim curInObj3 As CadLib.GraphicsBlock

            outpenCode = WallObj.PenCode
            inPenCode1 = 0
            inpenCode2 = 0
            inpenCode3 = 0


            curInObj1 = CadObj.GetObjValue(fno + 1, fid)
            If Not curInObj1 Is Nothing Then
                inPenCode1 = curInObj1.PenCode
            Else
                inPenCode1 = outpenCode1
            End If

            curInObj2 = CadObj.GetObjValue(fno + 2, fid)
            If Not curInObj2 Is Nothing Then
                inpenCode2 = curInObj2.PenCode
            Else
                inpenCode2 = outpenCode1
            End If

            curInObj3 = CadObj.GetObjValue(fno + 3, fid)
            If Not curInObj3 Is Nothing Then
                inpenCode3 = curInObj3.PenCode
            Else
                inpenCode3 = outpenCode1
            End If
            ' DeleteWall removes the wall before it is redrawn at the offset; its geometry is
            ' still read from WallObj afterwards.
            DeleteWall(fno, fid)

            Dim LinePS As PointDouble
            Dim LinePE As PointDouble
            WallObj.GetBegEndPoint(LinePS, LinePE)
            GetLinePoint(LinePS, LinePE, OffLength, outpt)
            ' The redraw keeps curRec's fid, type and status, with the outer pen code and the
            ' three companion pen codes gathered above.
            DrawEidtWall(fno, curRec.fid, LinePS, LinePE, curRec.type, curRec.status, outpenCode, inPenCode1, inpenCode2, inpenCode3)
        End If
    End Sub

End Class
