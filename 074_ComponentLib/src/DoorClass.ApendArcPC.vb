' Draws and maintains door and window components on three CAD layers: geometry, outline and label.
' ApendArcPC builds an arc-based component from fourteen control points around an origin and
' writes its outline, frame arc and label under one new fid. ReDraw walks the stored instances of
' a public id and resolves each one's parent block or corner polyline. It fills the shared pts,
' pte, pto and flag state and then dispatches to a per-shape redraw routine by class name and
' graph type. CopyObj clears the door layers of a target paper and refills them from a source
' paper, giving every copied object a fresh fid.
Imports System.Math
Imports CadLib
Imports Func

Partial Public Class DoorClass
    Inherits BaseComponet

    ''' <summary>
    ''' Requires ps to hold at least fourteen points (indices 0 to 13), because every branch reads
    ''' up to ps(13) and the common six sides pair 0-4, 1-5, 6-8, 7-9, 10-12 and 11-13. The arcs are
    ''' built first, then the graph type of the public id decides which extra cut lines are added; r
    ''' is used only as the radius of the single frame arc drawn near the end.
    ''' </summary>
    Public Sub ApendArcPC(ByVal OriginPt As PointDouble, ByVal r As Double, ByVal type As Integer, ByVal ps() As PointDouble)
        Dim arcs() As ArcBlock, ps1() As PointDouble, tempptm() As PointDouble
        Dim graphytype As Integer, status As Integer, layPenCode As Integer
        Dim lines() As PolyLineBlock
        Dim orect As GraphyRec
        Dim angle2 As Double, angle3 As Double, rn As Double
        Dim angle0 As Double, angle1 As Double, angle4 As Double, angle5 As Double
        Dim angle6 As Double
        Dim angleSpan0 As Double, angleSpan1 As Double
        Dim pto As New PointDouble
        Dim tempdist As Double
        angle0 = 0 : angle1 = 0 : angle2 = 0 : angle3 = 0
        pto = OriginPt
        ' Each span is what GetTowLinesAngle returns for a pair of points taken with the origin,
        ' and it is later added to a start angle, so every arc runs from its start to start plus
        ' span. angle4 and angle5 hold spans here but are reused as direction angles inside the
        ' Select, which works only because arcs(3) and arcs(4) are built before that point.
        angleSpan0 = ComponentMath.GetTowLinesAngle(ps(0), ps(1), pto)
        angleSpan1 = ComponentMath.GetTowLinesAngle(ps(8), ps(9), pto)
        angle4 = ComponentMath.GetTowLinesAngle(ps(10), ps(11), pto)
        angle5 = ComponentMath.GetTowLinesAngle(ps(12), ps(13), pto)
        ' Start angles are taken from the origin toward the first point of each pair, so the arcs
        ' begin on the rays through ps(0), ps(8), ps(10) and ps(12).
        angle0 = ComponentMath.GetLineAngle(ps(0), pto)
        angle1 = ComponentMath.GetLineAngle(ps(8), pto)
        angle2 = ComponentMath.GetLineAngle(ps(10), pto)
        angle3 = ComponentMath.GetLineAngle(ps(12), pto)
        ' Five concentric arcs about the origin; arcs(0) and arcs(1) share the same angles and
        ' differ only in radius, the distances to ps(0) and ps(2), giving two parallel curves.
        ReDim arcs(4)
        tempdist = 0
        tempdist = ComponentMath.CalcDistance(pto, ps(0))
        arcs(0) = ArcObj(pto, tempdist, angle0, angle0 + angleSpan0)
        tempdist = ComponentMath.CalcDistance(pto, ps(2))
        arcs(1) = ArcObj(pto, tempdist, angle0, angle0 + angleSpan0)
        tempdist = ComponentMath.CalcDistance(pto, ps(8))
        arcs(2) = ArcObj(pto, tempdist, angle1, angle1 + angleSpan1)
        tempdist = ComponentMath.CalcDistance(pto, ps(10))
        arcs(3) = ArcObj(pto, tempdist, angle2, angle2 + angle4)
        tempdist = ComponentMath.CalcDistance(pto, ps(12))
        arcs(4) = ArcObj(pto, tempdist, angle3, angle3 + angle5)
        ' pms comes from the map info of the public id; if none is found the method returns before
        ' anything, the arcs included, is written to CAD.
        graphytype = GetGraphytype(GetPubId(type))
        Dim pms() As Integer = Nothing
        GetMapInfoById(GetPubId(type), pms)
        If pms Is Nothing Then Exit Sub
        ps1 = Nothing : lines = Nothing
        ' Every branch builds the same six side lines; the graph type only decides the extra lines
        ' and helper points in ps1. Unlisted types get just the six sides and ps1 stays Nothing.
        Select Case graphytype
            Case 47
                ReDim Preserve ps1(9)
                angle4 = ComponentMath.GetLineAngle(ps(9), ps(7))
                angle5 = ComponentMath.GetLineAngle(ps(8), ps(6))
                angle6 = ComponentMath.GetLineAngle(ps(13), ps(11))
                rn = ComponentMath.GetLineAngle(ps(12), ps(10))
                ps1(0) = ComponentMath.GetExtendPt(ps(9), angle4, pms(4))
                ps1(1) = ComponentMath.GetExtendPt(ps(11), angle6, (pms(4) + pms(5)) * 2 / 3)
                ps1(2) = ComponentMath.GetExtendPt(ps(7), angle4, (pms(4) + pms(5)) * 2 / 3)
                ps1(3) = ComponentMath.GetExtendPt(ps(11), angle6, (pms(4) + pms(5)) / 3)
                ps1(4) = ComponentMath.GetExtendPt(ps(7), angle4, (pms(4) + pms(5)) / 3)

                ' Mirrors the previous five points on the other side pair, using the
                ' ps(8)-to-ps(6) and ps(12)-to-ps(10) directions with the same offsets.
                ps1(5) = ComponentMath.GetExtendPt(ps(8), angle5, pms(4))
                ps1(6) = ComponentMath.GetExtendPt(ps(10), rn, (pms(4) + pms(5)) * 2 / 3)
                ps1(7) = ComponentMath.GetExtendPt(ps(6), angle5, (pms(4) + pms(5)) * 2 / 3)
                ps1(8) = ComponentMath.GetExtendPt(ps(10), rn, (pms(4) + pms(5)) / 3)
                ps1(9) = ComponentMath.GetExtendPt(ps(6), angle5, (pms(4) + pms(5)) / 3)

                ' Fourteen lines: the six sides, then four cut lines on each side pair built from
                ' ps1.
                ReDim Preserve lines(13)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))

                lines(6) = LineObj(ps1(0), ps(9))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps1(3))
                lines(9) = LineObj(ps1(4), ps(11))

                lines(10) = LineObj(ps1(5), ps(8))
                lines(11) = LineObj(ps1(5), ps1(6))
                lines(12) = LineObj(ps1(7), ps1(8))
                lines(13) = LineObj(ps1(9), ps(10))
            Case 58
                ' Only the ps(9)/ps(7) side pair is cut here, with pms(2) as the first offset and
                ' pms(2)+pms(1) split into thirds.
                angle4 = ComponentMath.GetLineAngle(ps(9), ps(7))
                angle6 = ComponentMath.GetLineAngle(ps(13), ps(11))
                ReDim Preserve ps1(4)
                ReDim Preserve lines(9)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))

                ps1(0) = ComponentMath.GetExtendPt(ps(9), angle4, pms(2))
                ps1(1) = ComponentMath.GetExtendPt(ps(11), angle6, (pms(2) + pms(1)) * 2 / 3)
                ps1(2) = ComponentMath.GetExtendPt(ps(7), angle4, (pms(2) + pms(1)) * 2 / 3)
                ps1(3) = ComponentMath.GetExtendPt(ps(11), angle6, (pms(2) + pms(1)) / 3)
                ps1(4) = ComponentMath.GetExtendPt(ps(7), angle4, (pms(2) + pms(1)) / 3)

                lines(6) = LineObj(ps1(0), ps(9))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps1(3))
                lines(9) = LineObj(ps1(4), ps(11))
            Case 59
                ' Same pattern as type 58, but on the ps(8)/ps(6) and ps(12)/ps(10) pair.
                angle5 = ComponentMath.GetLineAngle(ps(8), ps(6))
                rn = ComponentMath.GetLineAngle(ps(12), ps(10))
                ReDim Preserve ps1(4)
                ReDim Preserve lines(9)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))
                ps1(0) = ComponentMath.GetExtendPt(ps(8), angle5, pms(2))
                ps1(1) = ComponentMath.GetExtendPt(ps(10), rn, (pms(2) + pms(1)) * 2 / 3)
                ps1(2) = ComponentMath.GetExtendPt(ps(6), angle5, (pms(2) + pms(1)) * 2 / 3)
                ps1(3) = ComponentMath.GetExtendPt(ps(10), rn, (pms(2) + pms(1)) / 3)
                ps1(4) = ComponentMath.GetExtendPt(ps(6), angle5, (pms(2) + pms(1)) / 3)
                lines(6) = LineObj(ps1(0), ps(8))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps1(3))
                lines(9) = LineObj(ps1(4), ps(10))

            Case 61
                ReDim Preserve ps1(3)
                ReDim Preserve lines(8)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))
                ' The circle through ps(12) about the origin, searched over the full 0 to 360
                ' range, is intersected with the line ps(7)-ps(9). Of the two hits, the one nearer
                ' ps(9) is kept, and a tie goes to tempptm(0). If no result comes back, the whole
                ' component is dropped.
                tempdist = ComponentMath.CalcDistance(pto, ps(12))
                tempptm = New PointDouble(1) {}
                ComponentMath.GetArcLineIntersectPt(ps(7), ps(9), pto, tempdist, 0, 360, tempptm)
                If tempptm Is Nothing Then Exit Sub
                If ComponentMath.CalcDistance(ps(9), tempptm(0)) > ComponentMath.CalcDistance(ps(9), tempptm(1)) Then
                    ps1(0) = tempptm(1)
                Else
                    ps1(0) = tempptm(0)
                End If
                ' ps1(1) is the midpoint of ps(11) and ps(13), and ps1(2) is the midpoint of ps(7)
                ' and the chosen hit; for example, ps(7) at (0,0) and a hit at (100,40) give
                ' (50,20).
                ps1(1).X = (ps(11).X + ps(13).X) / 2
                ps1(1).Y = (ps(11).Y + ps(13).Y) / 2
                ps1(2).X = (ps(7).X + ps1(0).X) / 2
                ps1(2).Y = (ps(7).Y + ps1(0).Y) / 2
                ' Three extra lines: from the hit to ps(9), from the hit to the far-side midpoint,
                ' and from the near midpoint to ps(11).
                lines(6) = LineObj(ps1(0), ps(9))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps(11))
            Case 62
                ReDim Preserve ps1(3)
                ReDim Preserve lines(8)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))
                ' Mirror of type 61 on the ps(6)-ps(8) line: it keeps the hit nearer ps(8) and
                ' joins toward the midpoint of ps(10) and ps(12).
                tempdist = ComponentMath.CalcDistance(pto, ps(12))
                tempptm = New PointDouble(1) {}
                ComponentMath.GetArcLineIntersectPt(ps(6), ps(8), pto, tempdist, 0, 360, tempptm)
                If tempptm Is Nothing Then Exit Sub
                If ComponentMath.CalcDistance(ps(8), tempptm(0)) > ComponentMath.CalcDistance(ps(8), tempptm(1)) Then
                    ps1(0) = tempptm(1)
                Else
                    ps1(0) = tempptm(0)
                End If
                ps1(1).X = (ps(10).X + ps(12).X) / 2
                ps1(1).Y = (ps(10).Y + ps(12).Y) / 2
                ps1(2).X = (ps(6).X + ps1(0).X) / 2
                ps1(2).Y = (ps(6).Y + ps1(0).Y) / 2
                lines(6) = LineObj(ps1(0), ps(8))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps(10))
            Case 63 ''三个飘窗在一起
                ReDim Preserve ps1(5)
                ReDim Preserve lines(11)

                ' Combines types 62 and 61: both side lines are cut by the same circle through
                ' ps(12). The first side's points go to ps1(0..2) and the second side's to
                ' ps1(3..5), and a missing intersection on either side drops the whole component.
                tempdist = ComponentMath.CalcDistance(pto, ps(12))
                Dim tempptm1() As PointDouble
                ReDim tempptm1(1)
                ComponentMath.GetArcLineIntersectPt(ps(6), ps(8), pto, tempdist, 0, 360, tempptm1)
                If tempptm1 Is Nothing Then Exit Sub
                If ComponentMath.CalcDistance(ps(8), tempptm1(0)) > ComponentMath.CalcDistance(ps(8), tempptm1(1)) Then
                    ps1(0) = tempptm1(1)
                Else
                    ps1(0) = tempptm1(0)
                End If
                ps1(1).X = (ps(10).X + ps(12).X) / 2
                ps1(1).Y = (ps(10).Y + ps(12).Y) / 2
                ps1(2).X = (ps(6).X + ps1(0).X) / 2
                ps1(2).Y = (ps(6).Y + ps1(0).Y) / 2


                tempptm1 = Nothing
                ComponentMath.GetArcLineIntersectPt(ps(7), ps(9), pto, tempdist, 0, 360, tempptm1)
                If tempptm1 Is Nothing Then Exit Sub
                If ComponentMath.CalcDistance(ps(9), tempptm1(0)) > ComponentMath.CalcDistance(ps(9), tempptm1(1)) Then
                    ps1(3) = tempptm1(1)
                Else
                    ps1(3) = tempptm1(0)
                End If
                ps1(4).X = (ps(11).X + ps(13).X) / 2
                ps1(4).Y = (ps(11).Y + ps(13).Y) / 2
                ps1(5).X = (ps(7).X + ps1(3).X) / 2
                ps1(5).Y = (ps(7).Y + ps1(3).Y) / 2

                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))
                lines(6) = LineObj(ps1(0), ps(8))
                lines(7) = LineObj(ps1(0), ps1(1))
                lines(8) = LineObj(ps1(2), ps(10))
                lines(9) = LineObj(ps1(3), ps(9))
                lines(10) = LineObj(ps1(3), ps1(4))
                lines(11) = LineObj(ps1(5), ps(11))
            Case Else
                ReDim Preserve lines(5)
                lines(0) = LineObj(ps(0), ps(4))
                lines(1) = LineObj(ps(1), ps(5))
                lines(2) = LineObj(ps(6), ps(8))
                lines(3) = LineObj(ps(7), ps(9))
                lines(4) = LineObj(ps(10), ps(12))
                lines(5) = LineObj(ps(11), ps(13))
        End Select

        ' One new fid is shared by the outline, the frame arc and the label, so all three layers
        ' refer to the same component; status comes from ApendLayParam.
        Dim fid As Integer
        fid = ProjFid.NextVal()
        status = ApendLayParam()
        orect = New GraphyRec()
        orect.fid = fid
        orect.type = type
        orect.caption = Func.DBOperationClass.GetNameByType(type)
        orect.status = status
        layPenCode = GetLayPenCode(type)
        ' Lines and arcs go to the RealMCNO1 layer as one union. The frame arc of radius r,
        ' starting at angle0 and spanning angleSpan0 like arcs(0), goes to RealMCNO.
        AddUnion(RealMCNO1, orect, CadObj, lines, arcs, layPenCode, 0)
        AddArc(RealMCNO, orect, CadObj, pto, r, angle0, angle0 + angleSpan0, layPenCode)
        Dim pts As PointDouble
        pts = pto
        ' The label radius is the distance from the origin to the midpoint of ps(6) and ps(8),
        ' with each coordinate rounded by CInt, which rounds halves to even. For example, x values
        ' 10 and 15 give 12.5, stored as 12, and the label follows angle1 over angleSpan1.
        Dim ptm As New PointDouble(CInt((ps(6).X + ps(8).X) / 2), _
                                  CInt((ps(6).Y + ps(8).Y) / 2))
        tempdist = ComponentMath.CalcDistance(pts, ptm)
        AddArcFontPC(RealMFCNO, orect, CadObj, pto, tempdist, angle1, angle1 + angleSpan1) ''写文字

        ' Color 7 is set for the same fid on all three layers.
        CadObj.SetGraphyColor(RealMCNO, fid, 7)
        CadObj.SetGraphyColor(RealMCNO1, fid, 7)
        CadObj.SetGraphyColor(RealMFCNO, fid, 7) ''文字的颜色

    End Sub

    ''' <summary>
    ''' cnos and types are parallel arrays from GetTypebyPubId. For each type, the geometry and text
    ''' layer numbers are resolved and each fid is redrawn by class name. The shared CadObj, pts,
    ''' pte, pto and flag are written before the per-shape routines are called, and the view is
    ''' repainted once at the end.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, _
                       ByVal graphytype As Integer)

        CadObj = theCadobj
        Dim cnos() As Integer = Nothing, types() As Integer = Nothing
        GetTypebyPubId(pubid, cnos, types)
        If types Is Nothing Then Exit Sub
        Dim fids() As Integer = Nothing
        Dim tempfno As Integer
        Dim ptempfno As Integer, ptempfid As Integer
        For i As Integer = 0 To types.Length - 1
            ' tempfno is the geometry layer and realFno is the text layer for the same cno; the
            ' same fid is looked up in both.
            tempfno = GetRealCNO(cnos(i), MCNO)
            GetFidsByType(tempfno, CadObj, types(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then Continue For
            Dim realFno = GetRealCNO(cnos(i), MFCNO)
            For j As Integer = 0 To fids.Length - 1
                Dim className As String = GetClassName(types(i))
                Dim objTemp As GraphicsBlock = CadObj.GetObjValue(tempfno, fids(j))
                If objTemp Is Nothing Then Continue For
                Dim objTextTemp As GraphicsBlock = CadObj.GetObjValue(realFno, fids(j))

                '飘窗凸PC窗、 飘窗凹TPC窗 具体操作比较特殊 单独列出
                Dim fids1() As Integer = Nothing
                ' For every class except 转角飘窗, the parent block comes from GetDoorPfid, and a
                ' parent fid of 0 skips the instance. The parent's begin and end points are loaded
                ' into pts and pte for every such class, not only for 飘窗.
                If className <> "转角飘窗" Then
                    GetDoorPfid(tempfno, fids(j), ptempfno, ptempfid)
                    If ptempfid = 0 Then Continue For

                    Dim windowBlock As GraphicsBlock = CadObj.GetObjValue(ptempfno, ptempfid)
                    windowBlock.GetBegEndPoint(pts, pte)
                Else
                    ''zj pc 转角落地普通飘窗
                    GetZJPCPfid(tempfno, fids(j), ptempfno, fids1)

                End If

                Dim mcdwidth = GetMCDWidth(types(i))
                If className = "门" Then
                    ReDrawM(tempfno, fids(j), mcdwidth, types(i))
                ElseIf className = "窗" Or className = "洞" Or className = "门联窗" Then
                    ReDrawCD(tempfno, fids(j), mcdwidth, types(i))
                ElseIf className = "飘窗" Then
                    ' The label position becomes pto; if the text object is not a TextObjectBlock,
                    ' pto keeps whatever value it held before.
                    If TypeOf objTextTemp Is TextObjectBlock Then
                        pto.X = DirectCast(objTextTemp, TextObjectBlock).X
                        pto.Y = DirectCast(objTextTemp, TextObjectBlock).Y
                    End If
                    ' The endpoints pass through MinPointToX as a pair and are read back.
                    ' EnsurDirection then sets flag from them and pto, before the graph type picks
                    ' one of the eight routines for 46, 47 and 58 to 63.
                    Dim points(1) As PointDouble
                    points(0) = pts
                    points(1) = pte
                    ComponentMath.MinPointToX(points)
                    pts = points(0)
                    pte = points(1)
                    flag = EnsurDirection(pts, pte, pto)
                    Dim graphId = GetGraphytypeByType(types(i))
                    If graphId = 46 Then
                        ReDrawPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 47 Then
                        ReDrawPCT(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 58 Then
                        ReDrawLPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 59 Then
                        ReDrawRPC(tempfno, fids(j), mcdwidth, types(i))
                    End If

                    If graphId = 60 Then
                        ReDrawTXPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 61 Then
                        ReDrawTXLPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 62 Then
                        ReDrawTXRPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                    If graphId = 63 Then
                        ReDrawTXDPC(tempfno, fids(j), mcdwidth, types(i))
                    End If
                ElseIf className = "转角飘窗" Then
                    Dim graphId = GetGraphytypeByType(types(i))
                    Dim ppts() As PointDouble = Nothing
                    ' The polyline's vertices are copied into ppts, which grows by one slot per
                    ' vertex. w1 and w2 are the lengths of its first two segments, rounded by
                    ' CInt, and are passed as the two widths to the corner routine chosen by graph
                    ' type 64 to 67.
                    Dim obj As GraphicsBlock = CadObj.GetObjValue(tempfno, fids(j))
                    If TypeOf obj Is PolyLineBlock Then
                        For k As Integer = 0 To DirectCast(obj, PolyLineBlock).ps.Length - 1
                            If ppts Is Nothing Then
                                ReDim ppts(0)
                            Else
                                ReDim Preserve ppts(ppts.Length)
                            End If
                            ppts(k) = DirectCast(obj, PolyLineBlock).ps(k)
                        Next
                    End If
                    Dim w1 = CInt(ComponentMath.CalcDistance(ppts(0), ppts(1)))
                    Dim w2 = CInt(ComponentMath.CalcDistance(ppts(1), ppts(2)))
                    If graphId = 64 Then
                        ReDrawZJPC(tempfno, fids(j), w1, w2, types(i))
                    ElseIf graphId = 65 Then
                        ReDrawZJLPC(tempfno, fids(j), w1, w2, types(i))
                    ElseIf graphId = 66 Then
                        ReDrawZJRPC(tempfno, fids(j), w1, w2, types(i))
                    ElseIf graphId = 67 Then
                        ReDrawZJDPC(tempfno, fids(j), w1, w2, types(i))
                    End If
                End If
            Next
        Next
        ' Trace points are reset and the view repainted once after all instances, not once per
        ' instance.
        CadObj.ResetTracePS()
        CadObj.Repaint(1)

    End Sub

    ''' <summary>
    ''' Replaces the door layers of the target paper with copies from the source paper for one
    ''' component name.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, _
           ByVal yPaperId As Integer, ByVal mPaperId As Integer, _
           ByVal comptype As String)  '旧文件号 新文件号 构件名
        ' Real layer numbers of the three door layers (MCNO, MCNO1, MFCNO) in the target paper.
        ' All three are cleared for the component's lay pen code before copying, so the target is
        ' left empty if CopyCom yields no types.
        Dim mRealCnos(2) As Integer
        mRealCnos(0) = CadObj.GetRealFno(mPaperId, DoorClass.MCNO)
        mRealCnos(1) = CadObj.GetRealFno(mPaperId, MCNO1)
        mRealCnos(2) = CadObj.GetRealFno(mPaperId, MFCNO)
        Dim laypencode As Integer
        laypencode = GetLayPenCode(comptype)
        ClearLayer(mRealCnos, laypencode, CadObj)
        InitLayer("门窗洞", mPaperId)
        Dim types() As Integer = Nothing, pubids() As Integer = Nothing

        ' CopyCom fills types and pubids as parallel arrays. types(i) is matched against field 2
        ' of the source layer, while pubids(i) becomes the type and caption of the copies.
        CopyCom(yPaperId, mPaperId, comptype, types, pubids)
        Dim yCno As Integer = 0, mCno As Integer = 0
        yCno = CadObj.GetRealFno(yPaperId, DoorClass.MCNO)
        mCno = CadObj.GetRealFno(mPaperId, DoorClass.MCNO)
        If types Is Nothing Then Exit Sub
        For i As Integer = 0 To types.Length - 1
            Dim yfids() As Integer = Nothing
            CadObj.GetFidsByField(yCno, yfids, 2, types(i))

            If yfids Is Nothing OrElse yfids.Length = 0 Then Continue For
            Dim type = pubids(i)
            Dim orect As New GraphyRec()
            orect.caption = GetNameByType(type)
            orect.type = type
            Dim status As Integer, fid As Integer, fid1 As Integer
            Dim obj As GraphicsBlock
            ' Each source fid gets a fresh fid and a status from EditLayParam on the source
            ' object; the same new fid is used on all three layers, so the copies stay linked as
            ' in ApendArcPC.
            For k As Integer = 0 To yfids.Length - 1
                fid1 = yfids(k)
                fid = ProjFid.NextVal
                status = LayParamClass.EditLayParam(CadObj, yCno, fid1, 0, 0)
                orect.status = status
                orect.fid = fid
                obj = CadObj.GetObjValue(yCno, fid1)
                If obj IsNot Nothing Then
                    CadObj.AppendObject(mCno, obj, orect)
                End If
                ' The companion layers are reached by adding 1 and 2 to the MCNO real number in
                ' both papers, so the code takes the three layers to lie at consecutive real
                ' numbers in the same order. A missing object on any one layer is skipped without
                ' stopping the others.
                obj = CadObj.GetObjValue(yCno + 1, fid1)
                If obj IsNot Nothing Then
                    CadObj.AppendObject(mCno + 1, obj, orect)
                End If
                obj = CadObj.GetObjValue(yCno + 2, fid1)
                If obj IsNot Nothing Then
                    CadObj.AppendObject(mCno + 2, obj, orect)
                End If
            Next
        Next
    End Sub
End Class
