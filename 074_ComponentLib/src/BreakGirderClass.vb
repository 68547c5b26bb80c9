''' <summary>
''' Runs an interactive command that splits a picked beam at points the user clicks. The first left
''' click picks the beam and reads its width. Each later left click on it draws a temporary break
''' marker and appends the clicked point to breakPs. A right click then calls BreakGirder, which
''' uses BreakObjs to cut the beam's centre line or arc into pieces, redraws each piece as a new
''' beam on the same layers and deletes the original. StepCount, selectfno, Selectfid, breakPs and
''' girderWidth carry the state between clicks, and SetInitState puts it back to the first stage.
''' </summary>
Public Class BreakGirderClass
    Inherits GirderClass
    ''' <summary>
    ''' Click stage: 0 while waiting for a beam, 1 once a beam is picked and break points are being
    ''' placed. LeftClick and RightClick branch on it, and SetInitState sets it back to 0.
    ''' </summary>
    Private StepCount As Integer = 0
    ''' <summary>
    ''' Raw cursor positions collected in stage 1, in click order and not yet projected onto the
    ''' beam; BreakObjs does the projecting. It stays Nothing until the first break click.
    ''' </summary>
    Private breakPs As CadLib.PointDouble() = Nothing
    ''' <summary>
    ''' Layer under which the picked beam's record is read; it is always set to RealLCNO when a beam
    ''' is picked, whichever layer was actually clicked.
    ''' </summary>
    Private selectfno As Integer = 0
    Private Selectfid As Integer = 0
    ''' <summary>
    ''' Beam width taken from the picked beam's type when it is picked; half of it sets how far each
    ''' break marker reaches on either side of the centre.
    ''' </summary>
    Private girderWidth As Integer = 0
    ''' <summary>
    ''' Sets up the temporary layer that holds the break markers, then enters stage 0.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

    ''' <summary>
    ''' Any key, whatever its code, abandons the command through ResetState; RightClick also comes
    ''' here with key 0 when no beam has been picked yet.
    ''' </summary>
    Public Overrides Sub KeyPress(key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)
    End Sub

    ''' <summary>
    ''' In stage 1 the break is applied with every point collected so far, and the tool returns to
    ''' stage 0, ready for another beam. If no break point was clicked, breakPs is Nothing and
    ''' BreakObjs yields a single piece spanning the whole beam, so the beam is redrawn as one new
    ''' object and the old one removed.
    ''' </summary>
    Public Overrides Sub RightClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        If StepCount = 1 Then
            ' NewStep is called before BreakGirder makes any change to the drawing.
            CadObj.NewStep()
            BreakGirder(selectfno, Selectfid, breakPs)
            CadObj.Repaint(1)
            SetInitState()
        Else
            Me.KeyPress(0)
        End If
    End Sub

    Public Overrides Sub LeftClick(X As Integer, Y As Integer, ByRef ret As Boolean)
        ' Stage 0 takes the first selected object as the beam; if nothing is selected, the click
        ' does nothing and the stage stays 0.
        If StepCount = 0 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFid IsNot Nothing Then
                ' Three layers are passed to AddSelectObj here, without RealMSCNO, which
                ' SetInitState does include.
                ReDim CNOArry(2)
                CNOArry(0) = RealLCNO
                CNOArry(1) = RealLCNO1
                CNOArry(2) = RealLFCNO
                Dim fids(0) As Integer
                fids(0) = CadObj.SelectFid(0)
                AddSelectObj(CNOArry, fids, False)
                ' The fid comes from the selection, but the layer is always RealLCNO, so
                ' BreakGirder's fno+1 and fno+2 lookups count up from this layer.
                selectfno = RealLCNO
                Selectfid = fids(0)
                CadObj.SetTipInfo(CadLib.TipType.KeyMessage, "指定断点的位置", "")
                ' Tool and cursor switch to placing break points until SetInitState switches them
                ' back.
                CadObj.SetTool(CadLib.ToolInfo.AddTR, Nothing, True)
                CadObj.SetCursor(CadLib.CursorType.Pick)
                StepCount = 1
                Dim rec As New CadLib.GraphyRec
                CadObj.GetRecByfid(selectfno, Selectfid, rec)
                ' This width depends only on the public id of the record's type and only sizes the
                ' markers; BreakGirder reads the width again, also passing the graphic type.
                girderWidth = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(rec.type))

            End If

        ElseIf StepCount = 1 Then
            ' The beam is reloaded on each click. If it is gone, or is neither a polyline nor an
            ' arc, the click is ignored and no point is recorded.
            Dim Graphicsblock As CadLib.GraphicsBlock = CadObj.GetObjValue(selectfno, Selectfid)
            If Graphicsblock Is Nothing Then Exit Sub
            Dim tPoint As CadLib.PointDouble
            If TypeOf (Graphicsblock) Is CadLib.PolyLineBlock Then
                Dim ang As Double
                Dim pt1 As New CadLib.PointDouble
                Dim pt2 As New CadLib.PointDouble
                Graphicsblock.GetBegEndPoint(pt1, pt2)
                ' PPt is the point NormalLineInterSect returns for the cursor against the beam's
                ' end points; the marker is centred there rather than at the raw cursor.
                Dim PPt As CadLib.PointDouble = Func.ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), pt1, pt2)
                ang = Func.ComponentMath.GetLineAngle(pt1, pt2)
                ' The marker crosses the beam at right angles, with pt1 and pt2 half the width
                ' either side of PPt. For a beam at angle 0 with width 300, they lie 150 units
                ' from PPt at 90 and -90 degrees.
                pt1 = Func.ComponentMath.GetExtendPt(PPt, ang + 90, girderWidth / 2)
                pt2 = Func.ComponentMath.GetExtendPt(PPt, ang - 90, girderWidth / 2)
                Dim ps() As CadLib.PointDouble
                Dim newrec As New CadLib.GraphyRec
                ' Each of the three temporary shapes gets its own fid from ProjFid.
                newrec.fid = ProjFid.NextVal()
                AddLine(GetRealCNO(BaseComponet.TCNO), newrec, pt1, pt2, 0)
                ps = Nothing
                ' GetBreakBJ is called once from each end, so a small closed triangle is drawn at
                ' both ends of the cross line.
                GetBreakBJ(pt1, pt2, ps)
                newrec.fid = ProjFid.NextVal()
                AddLines(GetRealCNO(BaseComponet.TCNO), newrec, CadObj, ps)
                newrec.fid = ProjFid.NextVal()
                ps = Nothing
                GetBreakBJ(pt2, pt1, ps)
                AddLines(GetRealCNO(BaseComponet.TCNO), newrec, CadObj, ps)
                CadObj.Repaint(1)
            ElseIf TypeOf (Graphicsblock) Is CadLib.ArcBlock Then
                ' For an arc, the centre and radius come from its bounding rectangle.
                Dim arcOriPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Graphicsblock.DblMbr)
                Dim arcR As Double = Func.ComponentMath.GetRadiusByMbr(Graphicsblock.DblMbr)
                Dim ang As Double
                Dim pt1 As CadLib.PointDouble
                Dim pt2 As CadLib.PointDouble
                ' ang is the direction GetLineAngle gives between the cursor and the centre; pt1
                ' and pt2 lie on that ray at the radius plus and minus half the width. With radius
                ' 5000 and width 400 they sit 5200 and 4800 from the centre.
                ang = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(0), arcOriPt)
                pt1 = Func.ComponentMath.GetExtendPt(arcOriPt, ang, arcR + girderWidth / 2)
                pt2 = Func.ComponentMath.GetExtendPt(arcOriPt, ang, arcR - girderWidth / 2)
                Dim ps() As CadLib.PointDouble
                Dim newrec As New CadLib.GraphyRec
                newrec.fid = ProjFid.NextVal()
                AddLine(GetRealCNO(BaseComponet.TCNO), newrec, pt1, pt2, 0)
                ps = Nothing
                GetBreakBJ(pt1, pt2, ps)
                newrec.fid = ProjFid.NextVal()
                AddLines(GetRealCNO(BaseComponet.TCNO), newrec, CadObj, ps)
                newrec.fid = ProjFid.NextVal()
                ps = Nothing
                GetBreakBJ(pt2, pt1, ps)
                AddLines(GetRealCNO(BaseComponet.TCNO), newrec, CadObj, ps)
                CadObj.Repaint(1)
            Else
                Exit Sub
            End If

            ' This is reached only after a marker was drawn, and the raw trace point, not PPt, is
            ' stored.
            tPoint = CadObj.TraceReal(0)
            If breakPs Is Nothing Then
                ReDim breakPs(0)
            Else
                ' ReDim Preserve to the current Length adds exactly one slot at the end, keeping
                ' earlier points.
                ReDim Preserve breakPs(breakPs.Length)
            End If
            breakPs(breakPs.Length - 1) = tPoint
        End If
    End Sub
    ''' <summary>
    ''' Builds a closed four-point outline: pt1, two points 100 units from pt1 at 150 degrees either
    ''' side of the angle GetLineAngle gives from pt2 to pt1, and pt1 again to close it. The size is
    ''' a fixed 100, whatever the beam width.
    ''' </summary>
    Private Sub GetBreakBJ(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByRef ps() As CadLib.PointDouble)
        Dim curang As Double = Func.ComponentMath.GetLineAngle(pt2, pt1)
        ReDim ps(3)
        ps(0) = pt1
        ps(1) = Func.ComponentMath.GetExtendPt(pt1, curang + 150, 100)
        ps(2) = Func.ComponentMath.GetExtendPt(pt1, curang - 150, 100)
        ps(3) = ps(0)
    End Sub
    ''' <summary>
    ''' Cuts the beam's geometry at the break points and appends the pieces to Lines or Arcs,
    ''' creating them from Nothing when needed. The caller's arrays are extended, not replaced, and
    ''' a missing beam leaves both untouched.
    ''' </summary>
    Private Sub BreakObjs(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As CadLib.PointDouble, ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        Dim graBlock As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If graBlock Is Nothing Then Exit Sub
        If TypeOf (graBlock) Is CadLib.PolyLineBlock Then
            Dim pt1 As New CadLib.PointDouble
            Dim pt2 As New CadLib.PointDouble
            graBlock.GetBegEndPoint(pt1, pt2)
            Dim tPts() As CadLib.PointDouble
            ' tPts starts with the two end points, and break points are appended after them.
            ReDim tPts(1)
            tPts(0) = pt1
            tPts(1) = pt2
            If ps IsNot Nothing Then
                For i As Integer = 0 To ps.Length - 1
                    Dim ppt As CadLib.PointDouble = Func.ComponentMath.NormalLineInterSect(ps(i), pt1, pt2)
                    ' Points that IsBreakLine rejects are dropped, so they create no piece.
                    If Func.ComponentMath.IsBreakLine(pt1, pt2, ppt) Then
                        ReDim Preserve tPts(tPts.Length)
                        tPts(tPts.Length - 1) = ppt
                    End If
                Next
            End If
            Func.ComponentMath.OrderLineArc(tPts, New CadLib.PolyLineBlock)
            ' Consecutive points of tPts, as left by OrderLineArc, form the pieces. Two end points
            ' plus two accepted breaks give four points and three pieces; with no accepted break,
            ' the single piece is the whole line.
            For i As Integer = 0 To tPts.Length - 2
                If Lines Is Nothing Then
                    ReDim Lines(0)
                Else
                    ReDim Preserve Lines(Lines.Length)
                End If
                Lines(Lines.Length - 1).Pt1 = tPts(i)
                Lines(Lines.Length - 1).pt2 = tPts(i + 1)
            Next
        ElseIf TypeOf (graBlock) Is CadLib.ArcBlock Then
            Dim BegPt As CadLib.PointDouble
            Dim EndPt As CadLib.PointDouble
            Dim Oripoint As CadLib.PointDouble
            Dim radius As Double
            Dim Ang2Arc As Double
            Dim Ang1Arc As Double
            Oripoint = Func.ComponentMath.GetOriginPtByMbr(graBlock.DblMbr)
            radius = Func.ComponentMath.GetRadiusByMbr(graBlock.DblMbr)
            ' Both angles are taken as 360 minus the stored end and start angles, and pieces are
            ' measured from Ang2Arc. EndAng 330 and StartAng 240 give Ang2Arc 30 and Ang1Arc 120.
            Ang2Arc = 360 - DirectCast(graBlock, CadLib.ArcBlock).EndAng
            Ang1Arc = 360 - DirectCast(graBlock, CadLib.ArcBlock).StartAng
            BegPt = Func.ComponentMath.GetExtendPt(Oripoint, Ang2Arc, radius)
            EndPt = Func.ComponentMath.GetExtendPt(Oripoint, Ang1Arc, radius)
            ' angA is the sweep from BegPt to EndPt about the centre, as GetTowLinesAngle computes
            ' it. It is seeded into tAngs so that the last piece ends at EndPt.
            Dim angA As Double = Func.ComponentMath.GetTowLinesAngle(BegPt, EndPt, Oripoint)
            Dim tAngs() As Double
            ReDim tAngs(0)
            tAngs(0) = angA
            If ps IsNot Nothing Then
                For i As Integer = 0 To ps.Length - 1
                    Dim ang As Double = Func.ComponentMath.GetTowLinesAngle(BegPt, ps(i), Oripoint)
                    ' Only break angles strictly below angA are kept, so a break exactly at the
                    ' far end, or past it, adds nothing.
                    If angA > ang Then
                        ReDim Preserve tAngs(tAngs.Length)
                        tAngs(tAngs.Length - 1) = ang
                    End If
                Next
            End If
            ' Every kept break is below angA, so after sorting angA is last.
            OrderAngles(tAngs)
            If tAngs IsNot Nothing Then
                For i As Integer = 0 To tAngs.Length - 1

                    If Arcs Is Nothing Then
                        ReDim Arcs(0)
                    Else
                        ReDim Preserve Arcs(Arcs.Length)
                    End If
                    Dim EndAng As Double = 0
                    Dim BegAng As Double = 0
                    ' Pieces run between consecutive offsets added to Ang2Arc. With Ang2Arc 30,
                    ' angA 90 and breaks at 20 and 50, tAngs becomes 20, 50, 90 and the pieces
                    ' span 30 to 50, 50 to 80 and 80 to 120.
                    If i = 0 Then
                        BegAng = Ang2Arc
                    Else
                        BegAng = tAngs(i - 1) + Ang2Arc
                    End If
                    EndAng = Ang2Arc + tAngs(i)
                    Arcs(Arcs.Length - 1).OriginPt = Oripoint
                    Arcs(Arcs.Length - 1).Radius = radius
                    Arcs(Arcs.Length - 1).StartAngle = BegAng
                    Arcs(Arcs.Length - 1).EndAngle = EndAng

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts ascending in place by swapping Angles(i) with any later smaller value, so 50, 20, 90
    ''' becomes 20, 50, 90. Nothing is left as it is, and a one-element array is unchanged.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then Exit Sub
        Dim Temp As Double = 0
        For i As Integer = 0 To Angles.Length - 2
            For j As Integer = i To Angles.Length - 1
                If Angles(i) > Angles(j) Then
                    Temp = Angles(i)
                    Angles(i) = Angles(j)
                    Angles(j) = Temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 梁打断，即删除原来的梁，生成打断的两根梁
    ''' </summary>
    Private Sub BreakGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As CadLib.PointDouble)
        Dim lines() As LineShape = Nothing
        Dim Arcs() As ArcShape = Nothing
        ' Both arrays start as Nothing, so afterwards each holds only this beam's pieces. A
        ' polyline fills only lines and an arc only Arcs, which is why the branches below test
        ' lines alone.
        BreakObjs(fno, fid, ps, lines, Arcs)
        If lines Is Nothing AndAlso Arcs Is Nothing Then Exit Sub
        ' properrlay picks how each piece's status is built: 0 calls ApendLayParam with no
        ' arguments, 1 uses one set of values read from the original beam, and 2 reads a set per
        ' piece. Any other value exits with nothing changed.
        Dim properrlay As Integer = Func.LayParamClass.GetProperType(CadObj, fno, fid)
        Dim PenBlock As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' The beam's hatch and text parts are read from the next two layers under the same fid,
        ' and their pen and pattern codes are reused for every piece.
        Dim patBlock As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim txtBlock As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        Dim newrec As New CadLib.GraphyRec
        ' newrec is filled from the original record, so its type carries over to every piece; fid,
        ' status and caption are overwritten for each piece.
        CadObj.GetRecByfid(fno, fid, newrec)
        If properrlay = 0 Then
            If lines IsNot Nothing Then
                For j As Integer = 0 To lines.Length - 1
                    ' Zero-length pieces, as from a break landing on an end point, are skipped.
                    If Func.ComponentMath.IsSamePoint(lines(j).Pt1, lines(j).pt2) Then Continue For
                    Dim ps1() As CadLib.PointDouble = Nothing
                    Dim ps2() As CadLib.PointDouble = Nothing
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    ' GetGirderPs turns the centre line and half-width into ps1 and ps2. ps1 is
                    ' drawn as the outline on RealLCNO and its first two points anchor both texts,
                    ' while ps2 is drawn with the hatch pattern on RealLCNO1.
                    Func.GraphySizeClass.GetGirderPs(lines(j).Pt1, lines(j).pt2, width / 2, ps1, ps2)
                    Dim status As Integer = Func.LayParamClass.ApendLayParam()
                    newrec.fid = ProjFid.NextVal()
                    ' Each piece becomes a separate object with a fresh fid and a fresh status
                    ' from ApendLayParam.
                    newrec.status = status

                    ' The caption is set back to the type name on each pass, because the
                    ' description overwrote it at the end of the previous pass.
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    AddLines(RealLCNO, newrec, CadObj, ps1, PenBlock.PenCode, 0)
                    AddLines(RealLCNO1, newrec, CadObj, ps2, patBlock.PenCode, patBlock.PatternCode)
                    AddLineFont(RealLFCNO, newrec, CadObj, ps1(0), ps1(1), width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    ' The description text on RealMSCNO uses the width reduced by FontSize.
                    AddLineFont(RealMSCNO, newrec, CadObj, ps1(0), ps1(1), width - FontSize, PenBlock.PenCode)
                Next
            Else
                For i As Integer = 0 To Arcs.Length - 1
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    ' From here on, width holds half the beam width and offsets the inner and
                    ' outer arcs.
                    width = width / 2

                    Dim status As Integer = Func.LayParamClass.ApendLayParam()
                    newrec.fid = ProjFid.NextVal()
                    newrec.status = status
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    ' The centre arc itself is drawn on RealLCNO with the original pen.
                    AddArc(RealLCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, PenBlock.PenCode)
                    Dim polys(1) As CadLib.PolyLineBlock
                    Dim Temp1() As CadLib.PointDouble = Nothing
                    Dim Temp2() As CadLib.PointDouble = Nothing


                    ' Temp1 and Temp2 receive the end points of the inner and outer arcs. polys
                    ' joins them into two end caps, and with the two arcs, AddUnion builds the
                    ' hatched band on RealLCNO1.
                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp1)
                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp2)
                    polys(0) = LineObj(Temp1(0), Temp2(0))
                    polys(1) = LineObj(Temp1(1), Temp2(1))
                    Dim Arcs1(1) As CadLib.ArcBlock

                    Arcs1(0) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    Arcs1(1) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    AddUnion(RealLCNO1, newrec, CadObj, polys, Arcs1, patBlock.PenCode, patBlock.PatternCode)
                    AddArcFont(RealLFCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    AddArcFont(RealMSCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width - FontSize, PenBlock.PenCode)
                Next
            End If

        ElseIf properrlay = 1 Then
            Dim Direction As String = ""
            Dim WaiDing2 As String = ""
            Dim WaiDing3 As String = ""
            ' The values are read once from the original beam. If that fails, the method leaves
            ' before drawing anything, so the beam stays as it was.
            If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, Direction, WaiDing2, WaiDing3) Then Exit Sub
            If lines IsNot Nothing Then
                For j As Integer = 0 To lines.Length - 1
                    If Func.ComponentMath.IsSamePoint(lines(j).Pt1, lines(j).pt2) Then Continue For
                    Dim ps1() As CadLib.PointDouble = Nothing
                    Dim ps2() As CadLib.PointDouble = Nothing
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    Func.GraphySizeClass.GetGirderPs(lines(j).Pt1, lines(j).pt2, width / 2, ps1, ps2)

                    ' Every piece is given the same three values.
                    Dim status As Integer = Func.LayParamClass.ApendLayParam(Direction, WaiDing2, WaiDing3)
                    newrec.fid = ProjFid.NextVal()
                    newrec.status = status
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    AddLines(RealLCNO, newrec, CadObj, ps1, PenBlock.PenCode, 0)
                    AddLines(RealLCNO1, newrec, CadObj, ps2, patBlock.PenCode, patBlock.PatternCode)
                    AddLineFont(RealLFCNO, newrec, CadObj, ps1(0), ps1(1), width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    AddLineFont(RealMSCNO, newrec, CadObj, ps1(0), ps1(1), width - FontSize, PenBlock.PenCode)
                Next
            Else
                For i As Integer = 0 To Arcs.Length - 1
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    width = width / 2

                    Dim status As Integer = Func.LayParamClass.ApendLayParam(Direction, WaiDing2, WaiDing3)
                    newrec.fid = ProjFid.NextVal()
                    newrec.status = status
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    AddArc(RealLCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, PenBlock.PenCode)
                    Dim polys(1) As CadLib.PolyLineBlock
                    Dim Temp1() As CadLib.PointDouble = Nothing
                    Dim Temp2() As CadLib.PointDouble = Nothing


                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp1)
                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp2)
                    polys(0) = LineObj(Temp1(0), Temp2(0))
                    polys(1) = LineObj(Temp1(1), Temp2(1))
                    Dim Arcs1(1) As CadLib.ArcBlock

                    Arcs1(0) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    Arcs1(1) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    AddUnion(RealLCNO1, newrec, CadObj, polys, Arcs1, patBlock.PenCode, patBlock.PatternCode)
                    AddArcFont(RealLFCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    AddArcFont(RealMSCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width - FontSize, PenBlock.PenCode)
                Next
            End If

        ElseIf properrlay = 2 Then
            Dim pt1 As CadLib.PointDouble
            Dim pt2 As CadLib.PointDouble
            Dim Direction1 As String = ""
            Dim WaiDing21 As String = ""
            Dim WaiDing31 As String = ""
            Dim WaiDing41 As String = ""
            If lines IsNot Nothing Then

                For j As Integer = 0 To lines.Length - 1
                    If Func.ComponentMath.IsSamePoint(lines(j).Pt1, lines(j).pt2) Then Continue For
                    Dim ps1() As CadLib.PointDouble = Nothing
                    Dim ps2() As CadLib.PointDouble = Nothing
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    Func.GraphySizeClass.GetGirderPs(lines(j).Pt1, lines(j).pt2, width / 2, ps1, ps2)
                    Dim linepts As New CadLib.PointDouble
                    Dim linepte As New CadLib.PointDouble

                    linepts = lines(j).Pt1
                    linepte = lines(j).pt2

                    ' The settings are looked up from this segment's own end points. Whether the
                    ' lookup fails depends on the beam alone, so it fails on the first segment,
                    ' before anything is drawn, and the original beam is kept.
                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, linepts, Direction1, linepte, WaiDing21, WaiDing31, WaiDing41) Then
                        Exit Sub
                    End If
                    ' The segment's own end points go into its status along with the looked-up
                    ' values, with a final argument of 0.
                    Dim status As Integer = Func.LayParamClass.ApendLayParam(Direction1, linepts, WaiDing21, linepte, WaiDing31, WaiDing41, 0)
                    newrec.fid = ProjFid.NextVal()
                    newrec.status = status
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    AddLines(RealLCNO, newrec, CadObj, ps1, PenBlock.PenCode, 0)
                    AddLines(RealLCNO1, newrec, CadObj, ps2, patBlock.PenCode, patBlock.PatternCode)
                    AddLineFont(RealLFCNO, newrec, CadObj, ps1(0), ps1(1), width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    AddLineFont(RealMSCNO, newrec, CadObj, ps1(0), ps1(1), width - FontSize, PenBlock.PenCode)
                Next
            Else
                For i As Integer = 0 To Arcs.Length - 1
                    Dim width As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(newrec.type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(newrec.type)))
                    width = width / 2
                    ' For arc pieces, the lookup and the status use the piece's end points on the
                    ' centre radius, found at its start and end angles.
                    pt1 = Func.ComponentMath.GetExtendPt(Arcs(i).OriginPt, Arcs(i).StartAngle, Arcs(i).Radius)
                    pt2 = Func.ComponentMath.GetExtendPt(Arcs(i).OriginPt, Arcs(i).EndAngle, Arcs(i).Radius)
                    If Not Func.LayParamClass.GetLayParam(CadObj, fno, fid, pt1, Direction1, pt2, WaiDing21, WaiDing31, WaiDing41) Then
                        Exit Sub
                    End If
                    Dim status As Integer = Func.LayParamClass.ApendLayParam(Direction1, pt1, WaiDing21, pt2, WaiDing31, WaiDing41, 0)
                    newrec.fid = ProjFid.NextVal()
                    newrec.status = status
                    newrec.caption = Func.DBOperationClass.GetNameByType(newrec.type)
                    AddArc(RealLCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, PenBlock.PenCode)
                    Dim polys(1) As CadLib.PolyLineBlock
                    Dim Temp1() As CadLib.PointDouble = Nothing
                    Dim Temp2() As CadLib.PointDouble = Nothing


                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp1)
                    Func.ComponentMath.GetArcTowPs(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle, Temp2)
                    polys(0) = LineObj(Temp1(0), Temp2(0))
                    polys(1) = LineObj(Temp1(1), Temp2(1))
                    Dim Arcs1(1) As CadLib.ArcBlock

                    Arcs1(0) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius - width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    Arcs1(1) = ArcObj(Arcs(i).OriginPt, Arcs(i).Radius + width, Arcs(i).StartAngle, Arcs(i).EndAngle)
                    AddUnion(RealLCNO1, newrec, CadObj, polys, Arcs1, patBlock.PenCode, patBlock.PatternCode)
                    AddArcFont(RealLFCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width, txtBlock.PenCode)
                    newrec.caption = Func.DBOperationClass.GetdescriptByType(newrec.type)
                    AddArcFont(RealMSCNO, newrec, CadObj, Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, width - FontSize, PenBlock.PenCode)
                Next
            End If


        Else
            Exit Sub
        End If
        ' This is reached only when a branch ran to its end. The original is deleted from the four
        ' layers from fno upward, after all pieces are drawn, so any early exit leaves it in
        ' place.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)

    End Sub

    ''' <summary>
    ''' Leaving the tool hands over to ClearState.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
    End Sub


    ''' <summary>
    ''' Returns to stage 0: a prompt to pick a beam, the main tool over the four beam layers, the
    ''' normal cursor, and cleared selection, break points, traces and temporary markers. Init and
    ''' RightClick both rely on it.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.KeyMessage, "请选择梁", "")
        ReDim CNOArry(3)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CNOArry(3) = RealMSCNO
        CadObj.SetTool(CadLib.ToolInfo.Main, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Normal)
        StepCount = 0
        selectfno = 0
        Selectfid = 0
        breakPs = Nothing
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub

End Class
