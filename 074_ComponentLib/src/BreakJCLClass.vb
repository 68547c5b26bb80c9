' Lets the user split one picked girder, drawn as a straight polyline or an arc, into pieces at
' clicked points. The first left click picks the girder. Each later left click draws a
' perpendicular or radial preview tick and records the click in breakPs. A right click runs
' BreakGirder, which gets the piece geometry from BreakObjs, draws each piece under a new id on
' the girder's layers with its own layout parameters, and then deletes the original objects on
' four consecutive layers. SetInitState returns the tool to girder selection and clears the
' recorded state after every break.
Imports CadLib
Imports Func

Public Class BreakJCLClass
    Inherits DrawJCLClass

    ''' <summary>
    ''' 0 while waiting for a girder to be picked, 1 while break points are collected. SetInitState
    ''' sets it back to 0, and a successful pick in LeftClick sets it to 1.
    ''' </summary>
    Dim StepCount As Integer = 0
    ''' <summary>
    ''' Raw clicked points, one per accepted click in step 1, in click order, and Nothing before the
    ''' first one. Mapping the points onto the girder is left to BreakObjs.
    ''' </summary>
    Dim breakPs() As PointDouble = Nothing
    ''' <summary>
    ''' LeftClick always stores RealJCLCNO here, whichever girder layer was clicked. BreakGirder
    ''' reaches the companion objects as this value plus 1, 2 and 3 with the same fid.
    ''' </summary>
    Dim selectfno As Integer = 0
    Dim Selectfid As Integer = 0
    ''' <summary>
    ''' Width of the picked girder's type, read once at selection. It sizes only the preview ticks,
    ''' and BreakGirder reads the width again for each piece.
    ''' </summary>
    Dim girderWidth As Integer = 0

    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key, whatever its code, goes to ResetState. RightClick outside step 1 also lands
        ' here with key 0.
        ResetState()
    End Sub

    ''' <summary>
    ''' Typed values play no part in this tool.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' In step 1 a right click commits the break even with no break point: BreakObjs then
        ' returns one piece covering the whole girder, so the girder is redrawn under a new id and
        ' the old objects are deleted.
        If StepCount = 1 Then
            ' NewStep is called before BreakGirder touches any object. SetInitState runs
            ' afterwards even if BreakGirder left early, so the tool always returns to selection.
            CadObj.NewStep()
            BreakGirder(selectfno, Selectfid, breakPs)
            CadObj.Repaint(1)
            SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub


    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If StepCount = 0 Then
            ' Step 0: only the first selected id, SelectFid(0), is used. If SelectFid is Nothing,
            ' the tool stays in step 0.
            CadObj.GetSelectedObj()
            If Not CadObj.SelectFid Is Nothing Then
                ' The same three layers as in SetInitState, passed to AddSelectObj together with
                ' the picked id.
                ReDim CNOArry(2)
                CNOArry(0) = RealJCLCNO
                CNOArry(1) = RealJCLCNO1
                CNOArry(2) = RealJCLFCNO

                Dim Fids(0) As Integer
                Fids(0) = CadObj.SelectFid(0)
                AddSelectObj(CNOArry, Fids, False)

                ' The layer number is fixed to RealJCLCNO because BreakGirder derives every
                ' companion layer by offset from it.
                selectfno = RealJCLCNO
                Selectfid = Fids(0)

                CadObj.SetTipInfo(TipType.EventTip, "指定断点得位置", "")
                ' Switch from object picking to point picking, so that later left clicks supply
                ' positions through TraceReal.
                CadObj.SetTool(ToolInfo.SelectPt, Nothing, True)
                CadObj.SetCursor(CursorType.DrawCursor)

                StepCount = 1

                Dim rec As New GraphyRec
                CadObj.GetRecByfid(selectfno, Selectfid, rec)

                ' The width is looked up through the public id of the record's type.
                girderWidth = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
            End If
        ElseIf StepCount = 1 Then
            ' Step 1: the girder is fetched again on each click. If it is gone, or is neither a
            ' polyline nor an arc, the click is ignored and no point is recorded.
            Dim baseobj As GraphicsBlock = CadObj.GetObjValue(selectfno, Selectfid)

            If baseobj Is Nothing Then
                Exit Sub
            End If

            If TypeOf (baseobj) Is PolyLineBlock Then
                Dim p1 = New PointDouble
                Dim p2 = New PointDouble
                baseobj.GetBegEndPoint(p1, p2)
                ' NormalLineInterSect maps the click onto the girder line, and the tick is centred
                ' there, reaching girderWidth/2 along the directions at +90 and -90 degrees to the
                ' line. For example, width 40 puts each end 20 units from the mapped point.
                Dim tpt = ComponentMath.NormalLineInterSect(CadObj.TraceReal(0), p1, p2)
                Dim kcjjd = ComponentMath.GetLineAngle(p1, p2)
                p1 = ComponentMath.GetExtendPt(tpt, kcjjd + 90.0, girderWidth / 2)
                p2 = ComponentMath.GetExtendPt(tpt, kcjjd - 90.0, girderWidth / 2)


                Dim nrec = New GraphyRec
                ' Each tick gets a fresh project id, so each tick is a separate object.
                nrec.fid = ProjFid.NextVal

                ' Ticks go on the layer given by GetRealCNO(TCNO), apart from the girder layers.
                AddLine(GetRealCNO(TCNO), nrec, p1, p2, 0)
                CadObj.Repaint(1)
            ElseIf TypeOf (baseobj) Is ArcBlock Then
                ' For an arc, the centre and radius come from its bounding rectangle. The tick
                ' lies on the line through the centre and the click and spans radius ±
                ' girderWidth/2. For example, R = 500 and width 40 give ends 520 and 480 from the
                ' centre.
                Dim yxB As PointDouble = ComponentMath.GetOriginPtByMbr(baseobj.DblMbr)
                Dim R As Double = ComponentMath.GetRadiusByMbr(baseobj.DblMbr)

                Dim kcjjd = ComponentMath.GetLineAngle(CadObj.TraceReal(0), yxB)

                Dim p1 = ComponentMath.GetExtendPt(yxB, kcjjd, R + girderWidth / 2)
                Dim p2 = ComponentMath.GetExtendPt(yxB, kcjjd, R - girderWidth / 2)

                Dim nrec = New GraphyRec
                nrec.fid = ProjFid.NextVal

                AddLine(GetRealCNO(TCNO), nrec, p1, p2, 0)
                CadObj.Repaint(1)
            Else
                Exit Sub
            End If

            ' The raw click is stored, not the tick's position. BreakObjs does its own mapping for
            ' lines and its own angle measurement for arcs.
            Dim pp = CadObj.TraceReal(0)
            If breakPs Is Nothing Then
                ReDim breakPs(0)
            Else
                ' ReDim Preserve to the old length raises the upper bound by one, so the new point
                ' goes into the last index.
                ReDim Preserve breakPs(breakPs.Length)
            End If
            breakPs(breakPs.Length - 1) = pp
        End If
    End Sub

    ''' <summary>
    ''' Computes piece geometry without changing the drawing. A polyline fills Lines, an arc fills
    ''' Arcs, and both stay untouched when the object is missing or of another type. Both arrays are
    ''' appended to, so a caller passes Nothing to receive only this girder's pieces.
    ''' </summary>
    Private Sub BreakObjs(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble, ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        Dim baseobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If baseobj Is Nothing Then
            Exit Sub
        End If

        If TypeOf (baseobj) Is PolyLineBlock Then
            Dim bPt As PointDouble, tPt As PointDouble
            baseobj.GetBegEndPoint(bPt, tPt)
            Dim newps(1) As PointDouble
            newps(0) = bPt
            newps(1) = tPt

            ' Only mapped points that IsBreakLine accepts for the segment bPt–tPt are added after
            ' the two end points.
            If Not ps Is Nothing Then
                For i = 0 To ps.Length - 1
                    Dim newp = ComponentMath.NormalLineInterSect(ps(i), bPt, tPt)
                    If ComponentMath.IsBreakLine(bPt, tPt, newp) Then
                        ReDim Preserve newps(newps.Length)
                        newps(newps.Length - 1) = newp
                    End If
                Next
            End If

            ' After OrderLineArc, consecutive entries of newps bound one piece, so n points give n
            ' - 1 segments. For example, two accepted breaks give 4 points and 3 segments.
            ComponentMath.OrderLineArc(newps, New PolyLineBlock)

            For i = 0 To newps.Length - 2
                If Lines Is Nothing Then
                    ReDim Lines(0)
                Else
                    ReDim Preserve Lines(Lines.Length)
                End If
                Lines(Lines.Length - 1).Pt1 = newps(i)
                Lines(Lines.Length - 1).pt2 = newps(i + 1)
            Next
        ElseIf TypeOf (baseobj) Is ArcBlock Then
            Dim zxb As PointDouble = ComponentMath.GetOriginPtByMbr(baseobj.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(baseobj.DblMbr)
            ' Both stored angles are mirrored as 360 minus the value, and all pieces are measured
            ' from the mirrored end angle. endPt2 and bPt are the arc's two end points on the
            ' circle.
            Dim endAngle As Double = 360.0 - CType(baseobj, ArcBlock).EndAng
            Dim beginAngle As Double = 360.0 - CType(baseobj, ArcBlock).StartAng
            Dim endPt2 = ComponentMath.GetExtendPt(zxb, endAngle, radius)
            Dim bPt = ComponentMath.GetExtendPt(zxb, beginAngle, radius)
            ' angle is the total sweep about the centre from endPt2 to bPt, and it stays in the
            ' list as the final boundary.
            Dim angle As Double = ComponentMath.GetTowLinesAngle(endPt2, bPt, zxb)

            Dim angles(0) As Double
            angles(0) = angle

            If Not ps Is Nothing Then
                For i = 0 To ps.Length - 1
                    Dim nangle As Double = ComponentMath.GetTowLinesAngle(endPt2, ps(i), zxb)
                    ' A break is kept only when its angle from endPt2 is strictly below the total
                    ' sweep. The sweep therefore stays the largest value and ends up last after
                    ' sorting.
                    If angle > nangle Then
                        ReDim Preserve angles(angles.Length)
                        angles(angles.Length - 1) = nangle
                    End If
                Next
            End If

            OrderAngles(angles)
            If Not angles Is Nothing Then
                For i = 0 To angles.Length - 1
                    If Arcs Is Nothing Then
                        ReDim Arcs(0)
                    Else
                        ReDim Preserve Arcs(Arcs.Length)
                    End If
                    Dim b As Double = 0 : Dim e As Double = 0

                    ' Worked example: endAngle 30, sweep 90 and breaks at 20 and 50 give sorted
                    ' angles 20, 50, 90 and arcs 30–50, 50–80 and 80–120. Each arc starts where
                    ' the previous one ended.
                    If i = 0 Then
                        b = endAngle
                    Else
                        b = angles(i - 1) + endAngle
                    End If
                    e = endAngle + angles(i)

                    Arcs(Arcs.Length - 1).OriginPt = zxb
                    Arcs(Arcs.Length - 1).Radius = radius
                    Arcs(Arcs.Length - 1).StartAngle = b
                    Arcs(Arcs.Length - 1).EndAngle = e
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts ascending in place by swapping each smaller later value into position i. Nothing and
    ''' one-element arrays are left unchanged.
    ''' </summary>
    Private Sub OrderAngles(ByRef Angles() As Double)
        If Angles Is Nothing Then
            Exit Sub
        End If
        Dim temp As Double = 0.0
        For i = 0 To Angles.Length - 2
            For j = i To Angles.Length - 1
                If Angles(i) > Angles(j) Then
                    temp = Angles(i)
                    Angles(i) = Angles(j)
                    Angles(j) = temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Replaces the girder with its pieces, using pen and pattern codes from the objects at fno,
    ''' fno+1 and fno+2 for the new ones. Every early exit comes before the deletions at the end, so
    ''' leaving early keeps the original objects.
    ''' </summary>
    Private Sub BreakGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble)
        Dim lineobjs() As LineShape = Nothing
        Dim arcobjs() As ArcShape = Nothing

        BreakObjs(fno, fid, ps, lineobjs, arcobjs)

        ' BreakObjs fills at most one of the two arrays. Both being Nothing means the object was
        ' missing or was neither a polyline nor an arc.
        If lineobjs Is Nothing AndAlso arcobjs Is Nothing Then
            Exit Sub
        End If

        ' lineType decides how each piece's layout parameters are built. 0 uses defaults, 1 reads
        ' two settings from the girder once and reuses them, 2 reads settings at each piece's end
        ' points, and any other value leaves without changes.
        Dim lineType As Integer = LayParamClass.GetProperType(CadObj, fno, fid)
        Dim gname As String = ""
        Dim mName As String = ""
        Dim rec As New GraphyRec
        Dim bline As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim mline As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim fline As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        CadObj.GetRecByfid(fno, fid, rec)
        ' gname captions the pieces on the first three layers, and mName captions the RealJCLMSCNO
        ' text.
        gname = DBOperationClass.GetNameByType(rec.type)
        mName = DBOperationClass.GetdescriptByType(rec.type)

        If lineType = 0 Then
            ' This reads as (lineobjs Is Nothing) = False, meaning line pieces exist. Otherwise
            ' the check above guarantees that arcobjs is set.
            If lineobjs Is Nothing = False Then
                For i = 0 To lineobjs.Length - 1
                    ' Zero-length pieces are skipped in this branch. They can arise when a break
                    ' coincides with another point.
                    If ComponentMath.IsSamePoint(lineobjs(i).Pt1, lineobjs(i).pt2) Then
                        Continue For
                    End If
                    Dim newps() As PointDouble = Nothing, newps1() As PointDouble = Nothing
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    GraphySizeClass.GetGirderPs(lineobjs(i).Pt1, lineobjs(i).pt2, w / 2, newps, newps1)
                    ' k is the index of the new layout parameter set and is stored as the piece's
                    ' rec.status.
                    Dim k = LayParamClass.ApendLayParam()
                    ' rec is reused for every piece, so fid and caption are reset each time. The
                    ' previous piece left caption set to mName.
                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname

                    AddLines(RealJCLCNO, rec, CadObj, newps, bline.PenCode, 0)
                    AddLines(RealJCLCNO1, rec, CadObj, newps1, mline.PenCode, mline.PatternCode)
                    AddLineFont(RealJCLFCNO, rec, CadObj, newps(0), newps(1), w, fline.PenCode)
                    rec.caption = mName
                    AddLineFont(RealJCLMSCNO, rec, CadObj, newps(0), newps(1), w - FontSize, fline.PenCode)
                Next
            Else
                For i = 0 To arcobjs.Length - 1
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    ' Assigning the halved value to an Integer rounds half to even: width 250
                    ' gives 125, while 125 gives 62.5, which is stored as 62.
                    w = w / 2

                    Dim k = LayParamClass.ApendLayParam()

                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname
                    AddArc(RealJCLCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline.PenCode)

                    ' The middle-layer object is a band: two arcs at radius ± w, joined at both
                    ' ends by straight lines through matching end points from GetArcTowPs.
                    Dim unionpart(1) As PolyLineBlock
                    Dim bline1 As PointDouble() = Nothing, bline2 As PointDouble() = Nothing

                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline1)
                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline2)
                    unionpart(0) = LineObj(bline1(0), bline2(0))
                    unionpart(1) = LineObj(bline1(1), bline2(1))

                    Dim unionpart1(1) As ArcBlock
                    unionpart1(0) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)
                    unionpart1(1) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)

                    AddUnion(RealJCLCNO1, rec, CadObj, unionpart, unionpart1, mline.PenCode, mline.PatternCode)
                    AddArcFont(RealJCLFCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w, fline.PenCode)
                    rec.caption = mName
                    AddArcFont(RealJCLMSCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w - FontSize, fline.PenCode)
                Next
            End If
        ElseIf lineType = 1 Then
            Dim layName As String = "", mname1 As String = ""
            ' The settings are read once for the whole girder. If reading fails, the method leaves
            ' before any piece is drawn.
            If Not LayParamClass.GetLayParam(CadObj, fno, fid, layName, mname1, Nothing) Then
                Exit Sub
            End If

            If lineobjs Is Nothing = False Then
                For i = 0 To lineobjs.Length - 1
                    Dim newps() As PointDouble = Nothing, newps1() As PointDouble = Nothing
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    GraphySizeClass.GetGirderPs(lineobjs(i).Pt1, lineobjs(i).pt2, w / 2, newps, newps1)
                    Dim k = LayParamClass.ApendLayParam(layName, mname1, Nothing)

                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname
                    AddLines(RealJCLCNO, rec, CadObj, newps, bline.PenCode, 0)
                    AddLines(RealJCLCNO1, rec, CadObj, newps1, mline.PenCode, mline.PatternCode)
                    AddLineFont(RealJCLFCNO, rec, CadObj, newps(0), newps(1), w, fline.PenCode)
                    rec.caption = mName
                    AddLineFont(RealJCLMSCNO, rec, CadObj, newps(0), newps(1), w - FontSize, fline.PenCode)
                Next
            Else
                For i = 0 To arcobjs.Length - 1
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    w = w / 2
                    Dim k = LayParamClass.ApendLayParam(layName, mname1, Nothing)

                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname
                    AddArc(RealJCLCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline.PenCode)

                    Dim unionpart(1) As PolyLineBlock
                    Dim bline1 As PointDouble() = Nothing, bline2 As PointDouble() = Nothing

                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline1)
                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline2)
                    unionpart(0) = LineObj(bline1(0), bline2(0))
                    unionpart(1) = LineObj(bline1(1), bline2(1))

                    Dim unionpart1(1) As ArcBlock
                    unionpart1(0) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)
                    unionpart1(1) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)

                    AddUnion(RealJCLCNO1, rec, CadObj, unionpart, unionpart1, mline.PenCode, mline.PatternCode)
                    AddArcFont(RealJCLFCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w, fline.PenCode)
                    rec.caption = mName
                    AddArcFont(RealJCLMSCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w - FontSize, fline.PenCode)
                Next
            End If
        ElseIf lineType = 2 Then
            Dim blay As String = "", elay As String = "", pave As String = ""

            If lineobjs Is Nothing = False Then
                For i = 0 To lineobjs.Length - 1
                    Dim newps() As PointDouble = Nothing, newps1() As PointDouble = Nothing
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    GraphySizeClass.GetGirderPs(lineobjs(i).Pt1, lineobjs(i).pt2, w / 2, newps, newps1)
                    Dim p1 = lineobjs(i).Pt1
                    Dim p2 = lineobjs(i).pt2

                    ' Whether the settings can be read depends on the beam alone, so a failure
                    ' comes on the first segment, before anything is drawn, and the original is
                    ' kept.
                    If Not LayParamClass.GetLayParam(CadObj, fno, fid, p1, blay, p2, elay, pave, Nothing) Then
                        Exit Sub
                    End If

                    ' Each piece gets its own parameter set, built from the layers and pave value
                    ' read at its own end points.
                    Dim k = LayParamClass.ApendLayParam(blay, p1, elay, p2, pave, Nothing, 0)
                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname
                    AddLines(RealJCLCNO, rec, CadObj, newps, bline.PenCode, 0)
                    AddLines(RealJCLCNO1, rec, CadObj, newps1, mline.PenCode, mline.PatternCode)
                    AddLineFont(RealJCLFCNO, rec, CadObj, newps(0), newps(1), w, fline.PenCode)
                    rec.caption = mName
                    AddLineFont(RealJCLMSCNO, rec, CadObj, newps(0), newps(1), w - FontSize, fline.PenCode)
                Next
            Else
                For i = 0 To arcobjs.Length - 1
                    Dim w As Integer = GetGirderWidth(DBOperationClass.GetPubId(rec.type))
                    w = w / 2
                    ' For arc pieces, the points passed to GetLayParam lie on the centre radius at
                    ' the piece's start and end angles.
                    Dim p1 = ComponentMath.GetExtendPt(arcobjs(i).OriginPt, arcobjs(i).StartAngle, arcobjs(i).Radius)
                    Dim p2 = ComponentMath.GetExtendPt(arcobjs(i).OriginPt, arcobjs(i).EndAngle, arcobjs(i).Radius)

                    If Not LayParamClass.GetLayParam(CadObj, fno, fid, p1, blay, p2, elay, pave, Nothing) Then
                        Exit Sub
                    End If

                    Dim k = LayParamClass.ApendLayParam(blay, p1, elay, p2, pave, Nothing, 0)

                    rec.fid = ProjFid.NextVal
                    rec.status = k
                    rec.caption = gname
                    AddArc(RealJCLCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline.PenCode)

                    Dim unionpart(1) As PolyLineBlock
                    Dim bline1 As PointDouble() = Nothing, bline2 As PointDouble() = Nothing

                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline1)
                    ComponentMath.GetArcTowPs(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle, bline2)
                    unionpart(0) = LineObj(bline1(0), bline2(0))
                    unionpart(1) = LineObj(bline1(1), bline2(1))

                    Dim unionpart1(1) As ArcBlock
                    unionpart1(0) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius - w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)
                    unionpart1(1) = ArcObj(arcobjs(i).OriginPt, arcobjs(i).Radius + w, arcobjs(i).StartAngle, arcobjs(i).EndAngle)

                    AddUnion(RealJCLCNO1, rec, CadObj, unionpart, unionpart1, mline.PenCode, mline.PatternCode)
                    AddArcFont(RealJCLFCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w, fline.PenCode)
                    rec.caption = mName
                    AddArcFont(RealJCLMSCNO, rec, CadObj, arcobjs(i).OriginPt, arcobjs(i).Radius, arcobjs(i).StartAngle, arcobjs(i).EndAngle, w - FontSize, fline.PenCode)
                Next
            End If
        Else
            ' Unknown line types leave before anything is drawn or deleted.
            Exit Sub
        End If

        ' Deletion comes last, once every piece exists. It covers four layers starting at fno with
        ' the same fid: the three read above plus fno+3.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)

    End Sub

    Public Overrides Sub Leave()
        ' Leaving the tool hands cleanup to ClearState.
        ClearState()
    End Sub

    ''' <summary>
    ''' Puts the tool back at step 0. It prompts for a girder, limits picking to the three girder
    ''' layers, clears the stored selection, break points, trace points and highlights, calls
    ''' DeleteTempDrawing and repaints.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.EventTip, "请选择基础梁", "")
        ReDim CNOArry(2)
        CNOArry(0) = RealJCLCNO
        CNOArry(1) = RealJCLCNO1
        CNOArry(2) = RealJCLFCNO
        CadObj.SetTool(ToolInfo.SelectObj, CNOArry, True)
        CadObj.SetCursor(CursorType.SelectCursor)

        StepCount = 0
        selectfno = 0
        Selectfid = 0
        ' LeftClick treats Nothing as "no points yet", so without this reset the next girder would
        ' inherit the old break points.
        breakPs = Nothing

        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub
End Class
