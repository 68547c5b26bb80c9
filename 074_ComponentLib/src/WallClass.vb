' Creates, edits, copies, deletes, retypes and redraws straight and arc walls in a CAD document
' reached through CadObj. One wall is stored under a single fid on a centre layer fno and on the
' layers fno+1, fno+2 and fno+3; most methods read or delete all four together. Drawing first
' trims the proposed segment against existing walls (YCLLine, falling back to YCLine1 and then
' YCLine2). It then passes the end points to an AdjustClass instance that runs InitAdjust, the
' trim and break steps, Adjust and finally an append or edit call. Deleting removes the doors,
' windows and girders held by the wall before the wall itself. Redrawing and retyping take a
' snapshot of the geometry and pen codes, delete the walls, draw them again and then redraw the
' components attached to them.
Imports CPT3D
Imports Func
Imports CadLib
Imports System.Drawing.Drawing2D

''' <summary>
''' Wall component. Every drawing and deleting method works on the inherited CadObj, so CadObj must
''' be set before they are called; ReDraw sets it itself, and the helpers that create other
''' components copy it into them.
''' </summary>
Public Class WallClass : Inherits BaseComponet
    ''' <summary>
    ''' Shared base layer numbers. The four values are consecutive, which matches the +1, +2 and +3
    ''' offsets the methods add to a wall's centre layer to reach its inner, outer and fourth
    ''' layers.
    ''' </summary>
    Public Shared QCNO As Integer = 201
    Public Shared QCNO1 As Integer = 202
    Public Shared QCNO2 As Integer = 203
    Public Shared QFCNO As Integer = 204
    ''' <summary>
    ''' Each instance resolves the real layer numbers once, at construction, from the shared base
    ''' numbers. A later change to QCNO and the others does not update instances that already exist.
    ''' </summary>
    Public RealQCNO As Integer = GetRealCNO(QCNO)
    Public RealQCNO1 As Integer = GetRealCNO(QCNO1)
    Public RealQCNO2 As Integer = GetRealCNO(QCNO2)
    Public RealQFCNO As Integer = GetRealCNO(QFCNO)

    ''' <summary>
    ''' Attached components are found from the wall's own geometry, so they are looked up and
    ''' deleted while the wall object still exists, and only then is the wall removed. The method
    ''' returns True whatever the two steps did.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        '删除墙相关构件
        DelCurWallCpt(fno, fid)
        DeleteWall(fno, fid)
        Return True
    End Function

    ''' <summary>
    ''' Turns the parallel code/fid pairs from GetWalltoCptF into deletions. For each pair it
    ''' creates the matching component class and deletes the fid on that component's layer. Swalefno
    ''' derives that layer from the wall layer and the component code.
    ''' </summary>
    Private Sub DelCurWallCpt(ByVal fno As Integer, ByVal wfid As Integer)
        Dim Cfnos As Integer() = Nothing, Cfids As Integer() = Nothing
        Dim WallObj As GraphicsBlock = CadObj.GetObjValue(fno, wfid)
        GetWalltoCptF(fno, WallObj, Cfnos, Cfids)
        '删除墙构件
        If Cfnos Is Nothing Or Cfids Is Nothing Then Exit Sub
        Dim fno1 As Integer = 0, Cpt As BaseComponet = Nothing
        ' Cfnos holds component codes (door/window or girder), not layer numbers; the real layer
        ' for each is computed from the wall layer in the branch below.
        For i As Integer = 0 To Cfnos.Length - 1
            If Cfnos(i) = DoorClass.MCNO Then
                Cpt = New SetMCDClass()
                fno1 = LayerObjectClass.Swalefno(fno, DoorClass.MCNO)
            ElseIf Cfnos(i) = QFGGirderClass.QFGLCNO Then
                Cpt = New QFGGirderClass()
                fno1 = LayerObjectClass.Swalefno(fno, QFGGirderClass.QFGLCNO)
            End If
            ' The component deletes from the same CAD document as this wall.
            Cpt.CadObj = CadObj
            Cpt.Delete(fno1, Cfids(i))
        Next
    End Sub

    ''' <summary>
    ''' Collects the door/window and girder objects that belong to a wall. It queries each component
    ''' layer for objects inside the wall's bounding rectangle, keeps those that WallContainGL
    ''' accepts, and appends the component code and fid to the two ByRef arrays. Door/window hits
    ''' come before girder hits. The arrays are extended, not reset, so callers pass Nothing to get
    ''' only this wall's components. A Nothing wall leaves them untouched.
    ''' </summary>
    Private Sub GetWalltoCptF(ByVal wfno As Integer, ByVal WallObj As GraphicsBlock, ByRef Cfnos() As Integer, ByRef Cfids() As Integer)
        If WallObj Is Nothing Then Exit Sub
        Dim MbrObj As GraphicsBlock
        ' New Integer is just 0; both values are replaced by derived layer numbers below.
        Dim MCDfno As New Integer, QFG集合梁fno As New Integer
        Dim MCDfids As Integer() = Nothing, QFG集合梁fids As Integer() = Nothing
        ' Receives the wall's bounding rectangle. That rectangle is the search window for both
        ' component queries, so it only picks candidates and WallContainGL makes the final
        ' decision.
        Dim objMBR As New MBRVar()
        'MBR相交的构件
        LayerObjectClass.GetMbrValue(WallObj, objMBR)

        ' Door/window and girder layers are derived from the wall's layer, so the search stays
        ' inside the wall's own layer group.
        MCDfno = LayerObjectClass.Swalefno(wfno, DoorClass.MCNO)
        QFG集合梁fno = LayerObjectClass.Swalefno(wfno, QFGGirderClass.QFGLCNO)
        'MBR包含的门窗
        CadObj.GetLayerObj(MCDfno, objMBR.XMin, objMBR.YMin, _
                           objMBR.XMax, objMBR.YMax, MCDfids, True)
        'MBR包含的圈分隔集合梁
        CadObj.GetLayerObj(QFG集合梁fno, objMBR.XMin, objMBR.YMin, _
                               objMBR.XMax, objMBR.YMax, QFG集合梁fids, True)

        ' With no door/window candidates the loop is skipped, but the girder pass below still
        ' runs.
        If MCDfids Is Nothing Then GoTo NextPart

        ' The rectangle query is coarse; only candidates that WallContainGL accepts for this wall
        ' are recorded.
        For i As Integer = 0 To MCDfids.Length - 1
            MbrObj = CadObj.GetObjValue(MCDfno, MCDfids(i))
            If LayerObjectClass.WallContainGL(WallObj, MbrObj) Then
                ' The first hit allocates one slot; each later hit grows both arrays by one and
                ' keeps their contents. For example, with Length 2, ReDim Preserve Cfids(2) gives
                ' Length 3, and the new slot is index 2, which is Length-1.
                If Cfids Is Nothing And Cfnos Is Nothing Then
                    ReDim Preserve Cfids(0)
                    ReDim Preserve Cfnos(0)
                Else
                    ReDim Preserve Cfids(Cfids.Length)
                    ReDim Preserve Cfnos(Cfnos.Length)
                End If
                ' The new entry always goes into the slot just added, and code and fid share the
                ' same index.
                Cfnos(Cfnos.Length - 1) = DoorClass.MCNO
                Cfids(Cfids.Length - 1) = MCDfids(i)
            End If
        Next
NextPart:
        ' With no girder candidates the arrays keep only the door/window hits, or stay Nothing.
        If QFG集合梁fids Is Nothing Then Exit Sub
        For i As Integer = 0 To QFG集合梁fids.Length - 1
            MbrObj = CadObj.GetObjValue(QFG集合梁fno, QFG集合梁fids(i))
            If LayerObjectClass.WallContainGL(WallObj, MbrObj) Then
                ' Same growth rule as the door pass, so girder entries are appended after any door
                ' entries already collected.
                If Cfids Is Nothing And Cfnos Is Nothing Then
                    ReDim Preserve Cfids(0)
                    ReDim Preserve Cfnos(0)
                Else
                    ReDim Preserve Cfids(Cfids.Length)
                    ReDim Preserve Cfnos(Cfnos.Length)
                End If
                Cfnos(Cfnos.Length - 1) = QFGGirderClass.QFGLCNO
                Cfids(Cfids.Length - 1) = QFG集合梁fids(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes a wall through AdjustClass so the geometry of neighbouring walls is adjusted as
    ''' well. A record whose type is -1 is not processed; -1 is the marker AddCloseLine gives to
    ''' closing lines.
    ''' </summary>
    Public Sub DeleteWall(ByVal fno As Integer, ByVal fid As Integer)
        Dim FirstObj As GraphicsBlock
        Dim cpti As New GraphyRec
        CadObj.GetRecByfid(fno, fid, cpti)
        FirstObj = CadObj.GetObjValue(fno + 1, fid)
        If cpti.type = -1 Then Exit Sub

        ' AdjustClass is initialised with type 0 for this layer. The three calls then run in this
        ' fixed order on the same instance: gather the lines meeting the wall, adjust them for the
        ' removal, then delete the wall.
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, 0, fno, ProjectPath, ReckonObj)
        adjust.GatherInterLine(fid)
        adjust.LineDeleteAdjust()
        adjust.DeletWall()
    End Sub

    ''' <summary>
    ''' Lower-level removal used by ReDraw. It reads the end points of the centre line and of the
    ''' inner (fno+1) and outer (fno+2) side lines, removes the closing line at each end of the
    ''' centre line, and then deletes the fid from all four layers. If a side object is missing, its
    ''' points keep their initial value.
    ''' </summary>
    Public Sub DeleteWall1(ByVal fno As Integer, ByVal fid As Integer)
        Dim MedPt1 As PointDouble, MedPt2 As PointDouble
        Dim Cpt As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim IntPt1 As New PointDouble, IntPt2 As New PointDouble
        If Not Cpt Is Nothing Then Cpt.GetBegEndPoint(MedPt1, MedPt2)
        Dim WallIntObj As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If Not WallIntObj Is Nothing Then WallIntObj.GetBegEndPoint(IntPt1, IntPt2)
        Dim WallOutObj As GraphicsBlock = CadObj.GetObjValue(fno + 2, fid)
        Dim OutPt3 As New PointDouble, OutPt4 As New PointDouble
        If Not WallOutObj Is Nothing Then WallOutObj.GetBegEndPoint(OutPt3, OutPt4)
        ' Called once for each end. The last argument names the end, and DeleteCloseLine compares
        ' it with MedPt1 and MedPt2 to decide which inner/outer end points to match.
        DeleteCloseLine(fno, MedPt1, MedPt2, IntPt1, IntPt2, OutPt3, OutPt4, MedPt1)
        DeleteCloseLine(fno, MedPt1, MedPt2, IntPt1, IntPt2, OutPt3, OutPt4, MedPt2)
        ' The same fid is removed from the centre layer and from the three layers after it.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
        CadObj.DeleteObject(fno + 3, fid)
    End Sub

    ''' <summary>
    ''' Removes the closing line or lines at one end of a wall. It searches near the inner and outer
    ''' lines, keeps records of type -1 that touch the inner or outer end point at the chosen end,
    ''' and then deletes the one touching SrcPt and the one touching DstPt. When several touch the
    ''' same point, only the first one spanning both SrcPt and DstPt is deleted.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal fno As Integer, ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, _
               ByVal IntPt1 As PointDouble, ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, _
               ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble)
        Dim SrcPt As PointDouble
        Dim DstPt As PointDouble
        ' Closing lines are stored on the inner-line layer fno+1; AddCloseLine writes them there
        ' through RealQCNO1 with record type -1.
        Dim IntFno As Integer = fno + 1, OutFno As Integer = fno + 2
        Dim Mbr As New MBRVar()
        ' The bounding rectangle of the inner line serves as the search window for candidate
        ' closing lines; the outer line's rectangle gives a second window below.
        LayerObjectClass.GetMbrValue(IntPt1, IntPt2, Mbr)
        Dim IntFids() As Integer = Nothing
        CadObj.GetLayerObj(IntFno, Mbr.XMax, Mbr.YMax, Mbr.XMin, Mbr.YMin, IntFids, True)
        LayerObjectClass.GetMbrValue(OutPt1, OutPt2, Mbr)
        Dim OutFids() As Integer = Nothing
        CadObj.GetLayerObj(IntFno, Mbr.XMax, Mbr.YMax, Mbr.XMin, Mbr.YMin, OutFids, True)
        Dim fids() As Integer = Nothing
        ' Combines the two query results into the single candidate list examined below.
        ComponentMath.Getfids(IntFids, OutFids, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim theRec As New GraphyRec()
        Dim chfid() As Integer = Nothing
        For i As Integer = 0 To fids.Length - 1
            CadObj.GetObjValue(IntFno, fids(i), theRec)
            ' Only type -1 records, the closing-line marker, are considered; wall side lines on
            ' the same layer are skipped.
            If theRec.type = -1 Then
                Dim chObj As New PolyLineBlock
                CadObj.GetObjValue(chObj, IntFno, fids(i))
                If chObj.ps Is Nothing Then Continue For
                ' Cpt picks the end. At end 2, a closing line qualifies when either of its end
                ' points equals IntPt2 or OutPt2. The chain of checks reaches Part on the first
                ' match and skips the line only when none of the four comparisons matches.
                If ComponentMath.IsSamePoint(MedPt2, Cpt) Then
                    If Not ComponentMath.IsSamePoint(IntPt2, chObj.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt2, chObj.ps(1)) Then GoTo Part
                        If ComponentMath.IsSamePoint(OutPt2, chObj.ps(0)) Then GoTo Part
                        If Not ComponentMath.IsSamePoint(OutPt2, chObj.ps(1)) Then Continue For
                    End If
' The first qualifying line fixes SrcPt and DstPt to the inner and outer points of this end. Later
' lines are only appended. Each call takes a single branch, so both points always come from the
' same end.
Part:
                    If chfid Is Nothing Then
                        ReDim Preserve chfid(0)
                        SrcPt = IntPt2 : DstPt = OutPt2
                    Else : ReDim Preserve chfid(chfid.Length)
                    End If
                    chfid(chfid.Length - 1) = fids(i)
                ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) Then
                    If Not ComponentMath.IsSamePoint(IntPt1, chObj.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt1, chObj.ps(1)) Then GoTo Part1
                        If ComponentMath.IsSamePoint(OutPt1, chObj.ps(0)) Then GoTo Part1
                        If Not ComponentMath.IsSamePoint(OutPt1, chObj.ps(1)) Then Continue For
                    End If
Part1:
                    If chfid Is Nothing Then
                        ReDim Preserve chfid(0)
                        SrcPt = IntPt1 : DstPt = OutPt1
                    Else : ReDim Preserve chfid(chfid.Length)
                    End If
                    chfid(chfid.Length - 1) = fids(i)
                End If
            End If
        Next
        ' No closing line at this end means nothing is deleted.
        If chfid Is Nothing Then Exit Sub
        ' IntFids and OutFids are reused here with a new meaning: the closing lines touching SrcPt
        ' and the closing lines touching DstPt. A line spanning the wall end appears in both.
        IntFids = Nothing : OutFids = Nothing
        For i As Integer = 0 To chfid.Length - 1
            Dim chObj As New PolyLineBlock
            CadObj.GetObjValue(chObj, IntFno, chfid(i))
            If chObj.ps Is Nothing Then Continue For
            If ComponentMath.IsSamePoint(chObj.ps(0), SrcPt) Or ComponentMath.IsSamePoint(chObj.ps(1), SrcPt) Then
                If IntFids Is Nothing Then
                    ReDim Preserve IntFids(0)
                Else : ReDim Preserve IntFids(IntFids.Length)
                End If
                IntFids(IntFids.Length - 1) = chfid(i)
            End If
            If ComponentMath.IsSamePoint(chObj.ps(0), DstPt) Or ComponentMath.IsSamePoint(chObj.ps(1), DstPt) Then
                If OutFids Is Nothing Then
                    ReDim Preserve OutFids(0)
                Else : ReDim Preserve OutFids(OutFids.Length)
                End If
                OutFids(OutFids.Length - 1) = chfid(i)
            End If
        Next
        ' A single line touching SrcPt is deleted without a further check. With several, only the
        ' first one whose end points cover both SrcPt and DstPt is deleted.
        If Not IntFids Is Nothing Then
            If IntFids.Length > 1 Then
                For i As Integer = 0 To IntFids.Length - 1
                    Dim li As New PolyLineBlock
                    CadObj.GetObjValue(li, IntFno, IntFids(i))
                    If li.ps Is Nothing Then Continue For
                    If (ComponentMath.IsSamePoint(li.ps(0), SrcPt) Or ComponentMath.IsSamePoint(li.ps(1), SrcPt)) AndAlso (ComponentMath.IsSamePoint(li.ps(0), DstPt) Or ComponentMath.IsSamePoint(li.ps(1), DstPt)) Then
                        CadObj.DeleteObject(IntFno, IntFids(i))
                        Exit For
                    End If
                Next
            Else : CadObj.DeleteObject(IntFno, IntFids(0))
            End If
        End If
        ' Same selection for the lines touching DstPt. They are read from IntFno because closing
        ' lines live on the inner layer.
        If Not OutFids Is Nothing Then
            If OutFids.Length > 1 Then
                For i As Integer = 0 To OutFids.Length - 1
                    Dim lo As New PolyLineBlock
                    CadObj.GetObjValue(lo, IntFno, OutFids(i))
                    If lo.ps Is Nothing Then Continue For
                    If (ComponentMath.IsSamePoint(lo.ps(0), SrcPt) Or ComponentMath.IsSamePoint(lo.ps(1), SrcPt)) AndAlso (ComponentMath.IsSamePoint(lo.ps(0), DstPt) Or ComponentMath.IsSamePoint(lo.ps(1), DstPt)) Then
                        CadObj.DeleteObject(IntFno, OutFids(i))
                        Exit For
                    End If
                Next
            Else : CadObj.DeleteObject(IntFno, OutFids(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 用于绘制CAD文件
    ''' </summary>
    Public Sub YCLLine(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
                       ByVal fno As Integer, ByVal type As Integer)
        ' Trims the proposed segment pt1-pt2 against the existing walls on layer fno and writes
        ' the result back through the ByRef points. Straight walls are handled by the parallel,
        ' crossing and end-touching rules below; arc walls are handled by testing the ends against
        ' the wall area. Both points become Nothing when the segment is covered by an existing
        ' wall, and callers check for this with IsPtDblNothing. When no rule fired, YCLine1 and
        ' then YCLine2 try simpler cuts.
        Dim fids() As Integer, IntFids() As Integer, OutFids() As Integer, MidFids() As Integer
        Dim Wall As Boolean
        Dim Mbr As MBRVar = Nothing
        ' Full thickness of the new wall type. Half of it widens the search rectangle. CInt rounds
        ' half to even, so a thickness of 240 gives 120, and 245 gives 122.5, which becomes 122.
        Dim Ply As Integer = DBOperationClass.GetWallPlyByType(type)
        LayerObjectClass.GetMbrValue(pt1, pt2, CInt(Ply / 2), Mbr)
        IntFids = Nothing
        ' The centre, inner and outer layers are all queried, so a wall is found even when only
        ' one of its lines reaches the widened rectangle.
        LayerObjectClass.GetObjfidsBymbr(CadObj, Mbr, fno + 1, IntFids)
        OutFids = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, Mbr, fno + 2, OutFids)
        MidFids = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, Mbr, fno, MidFids)
        fids = Nothing
        ' The three fid lists are merged in two steps; the second step feeds the first result back
        ' in together with the centre-layer list.
        ComponentMath.Getfids(IntFids, OutFids, fids)
        ComponentMath.Getfids(fids, MidFids, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        ' Wall records whether the new type satisfies IsTWall. This decides, further down, whether
        ' a side-line crossing exactly at an end point of the new segment is ignored.
        Wall = IsTWall(type)
        Dim tpt As New PointDouble
        Dim cbObj As GraphicsBlock = Nothing
        ' Both distances start at MaxValue, so the first candidate cut on each side is always
        ' taken. After that, a start cut is kept only if it lies closer to pt2 than the previous
        ' one. For example, with pt1=(0,0), pt2=(1000,0) and start cuts at x=100 (900 from pt2)
        ' and x=150 (850), the start moves to (150,0).
        Dim lDistance As Double = Double.MaxValue, rDistance As Double = Double.MaxValue
        Dim tFirstPoint As PointDouble = pt1, tSecondPoint As PointDouble = pt2
        ' YL records whether any rule moved an end. If none did, the YCLine1 fallback runs instead
        ' of the write-back.
        Dim theRec As New GraphyRec() : Dim YL As Boolean = False
        For i As Integer = 0 To fids.Length - 1
            ' theRec receives the existing object's record; its type supplies that wall's
            ' thickness and the IsTWall test.
            cbObj = CadObj.GetObjValue(fno, fids(i), theRec)
            If cbObj Is Nothing Then
                Continue For
            ElseIf TypeOf (cbObj) Is PolyLineBlock Then
                With CType(cbObj, PolyLineBlock)
                    ' A nothing intersection point is treated as the parallel case. It only acts
                    ' when the existing wall satisfies IsTWall and the new type does not.
                    tpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, .ps(0), .ps(1))
                    If ComponentMath.IsPtDblNothing(tpt) Then
                        If IsTWall(theRec.type) Then
                            If Not IsTWall(type) Then
                                Dim p1 As PointDouble = CType(cbObj, PolyLineBlock).ps(0)
                                Dim p2 As PointDouble = CType(cbObj, PolyLineBlock).ps(1)
                                ' Parallel receives the running end points by reference. It may
                                ' shorten them or clear both; returning False means the lines do
                                ' not overlap, and that wall is skipped.
                                If ComponentMath.IsParallel(p1, p2, tFirstPoint, tSecondPoint) Then
                                    Dim wallply As Integer = DBOperationClass.GetWallPlyByType(theRec.type)
                                    If Not Me.Parallel(p1, p2, Ply, tFirstPoint, tSecondPoint, wallply) Then Continue For
                                    YL = True
                                End If
                            End If
                        End If
                    ElseIf ComponentMath.IsLineLineBreak(pt1, pt2, .ps(0), .ps(1), tpt) Then
                        YL = True
                        Dim IntObj1 As New PolyLineBlock
                        Dim OutObj1 As New PolyLineBlock
                        Dim tpt1 As New PointDouble, tpt2 As New PointDouble
                        CadObj.GetObjValue(IntObj1, fno + 1, fids(i))
                        CadObj.GetObjValue(OutObj1, fno + 2, fids(i))
                        ' Walls with a missing or zero-length side line cannot give side crossings
                        ' and are skipped.
                        If IntObj1 Is Nothing Or IntObj1.ps Is Nothing Or OutObj1 Is Nothing Or OutObj1.ps Is Nothing Then Continue For
                        If ComponentMath.IsSamePoint(IntObj1.ps(0), IntObj1.ps(1)) Then Continue For
                        If ComponentMath.IsSamePoint(OutObj1.ps(0), OutObj1.ps(1)) Then Continue For
                        tpt1 = ComponentMath.GetTowLineIntersecPt(pt1, pt2, IntObj1.ps(0), IntObj1.ps(1))
                        tpt2 = ComponentMath.GetTowLineIntersecPt(pt1, pt2, OutObj1.ps(0), OutObj1.ps(1))
                        ' The three cases below are: only the outer crossing accepted, only the
                        ' inner crossing accepted, or both accepted. Neither accepted means the
                        ' segment does not pass through this wall.
                        If ComponentMath.IsBreakLine(pt1, pt2, tpt1) = False AndAlso ComponentMath.IsBreakLine(pt1, pt2, tpt2) = False Then Continue For
                        If ComponentMath.IsBreakLine(pt1, pt2, tpt1) = False Then
                            If ComponentMath.IsSamePoint(tpt2, pt1) Or ComponentMath.IsSamePoint(tpt2, pt2) Then Continue For
                            ' Whichever end of the new segment is nearer the accepted side
                            ' crossing is the end replaced by the centre crossing tpt.
                            If ComponentMath.CalcDistance(pt1, tpt1) < ComponentMath.CalcDistance(pt2, tpt1) Then
                                If lDistance > ComponentMath.CalcDistance(pt2, tpt) Then
                                    lDistance = ComponentMath.CalcDistance(pt2, tpt)
                                    tFirstPoint = tpt
                                End If
                            Else
                                If rDistance > ComponentMath.CalcDistance(pt1, tpt) Then
                                    rDistance = ComponentMath.CalcDistance(pt1, tpt)
                                    tSecondPoint = tpt
                                End If
                            End If
                        ElseIf ComponentMath.IsBreakLine(pt1, pt2, tpt2) = False Then
                            If ComponentMath.IsSamePoint(tpt1, pt1) Or ComponentMath.IsSamePoint(tpt1, pt2) Then Continue For
                            If ComponentMath.CalcDistance(pt1, tpt2) < ComponentMath.CalcDistance(pt2, tpt2) Then
                                If lDistance > ComponentMath.CalcDistance(pt2, tpt) Then
                                    lDistance = ComponentMath.CalcDistance(pt2, tpt)
                                    tFirstPoint = tpt
                                End If
                            Else
                                If rDistance > ComponentMath.CalcDistance(pt1, tpt) Then
                                    rDistance = ComponentMath.CalcDistance(pt1, tpt)
                                    tSecondPoint = tpt
                                End If
                            End If
                        Else
                            ' Both new end points sit exactly on this wall's side lines. The
                            ' segment lies wholly across the existing wall, so both points are
                            ' cleared to stop the draw.
                            If (ComponentMath.IsSamePoint(pt1, tpt1) Or ComponentMath.IsSamePoint(pt1, tpt2)) AndAlso (ComponentMath.IsSamePoint(pt2, tpt1) Or ComponentMath.IsSamePoint(pt2, tpt2)) Then
                                pt1 = Nothing : pt2 = Nothing
                                Exit Sub
                            End If
                            ' Only one new end touches a side line; that end is replaced by the
                            ' centre crossing, using the same nearest-kept rule as above.
                            If ComponentMath.IsSamePoint(pt1, tpt1) Or ComponentMath.IsSamePoint(pt1, tpt2) Then
                                If lDistance > ComponentMath.CalcDistance(pt2, tpt) Then
                                    lDistance = ComponentMath.CalcDistance(pt2, tpt)
                                    tFirstPoint = tpt
                                End If
                            ElseIf ComponentMath.IsSamePoint(pt2, tpt1) Or ComponentMath.IsSamePoint(pt2, tpt2) Then
                                If rDistance > ComponentMath.CalcDistance(pt1, tpt) Then
                                    rDistance = ComponentMath.CalcDistance(pt1, tpt)
                                    tSecondPoint = tpt
                                End If
                            End If
                        End If
                    Else
                        ' The centre lines do not cross inside both segments. When tpt is on the
                        ' existing centre line but outside the new segment, the new wall stops
                        ' short of the existing one, so its end is snapped to tpt. This uses the
                        ' inner line first and the outer line if the inner one fails.
                        If ComponentMath.IsBreakLine(.ps(0), .ps(1), tpt) Then
                            If ComponentMath.IsBreakLine(pt1, pt2, tpt) Then
                            Else
                                Dim IntObj1 As New PolyLineBlock
                                Dim tpt1 As New PointDouble
                                CadObj.GetObjValue(IntObj1, fno + 1, fids(i))
                                If Not IntObj1 Is Nothing Then
                                    tpt1 = ComponentMath.GetTowLineIntersecPt(pt1, pt2, IntObj1.ps(0), IntObj1.ps(1))
                                    ' For type 0 or a new type that fails IsTWall, a side crossing
                                    ' exactly at an end of the new segment means the ends already
                                    ' meet, and the wall is skipped.
                                    If type = 0 OrElse Wall = False Then
                                        If ComponentMath.IsSamePoint(tpt1, pt1) Then Continue For
                                        If ComponentMath.IsSamePoint(tpt1, pt2) Then Continue For
                                    End If
                                    If ComponentMath.IsLineLineBreak(pt1, pt2, IntObj1.ps(0), IntObj1.ps(1), tpt1) Then
                                        ' A cut nearer pt1 moves the start and a cut nearer pt2
                                        ' moves the end, each keeping the candidate that lies
                                        ' furthest into the segment.
                                        If ComponentMath.CalcDistance(pt1, tpt) < ComponentMath.CalcDistance(pt2, tpt) Then
                                            If lDistance > ComponentMath.CalcDistance(pt2, tpt) Then
                                                YL = True
                                                lDistance = ComponentMath.CalcDistance(pt2, tpt)
                                                tFirstPoint = tpt
                                            End If
                                        Else
                                            If rDistance > ComponentMath.CalcDistance(pt1, tpt) Then
                                                YL = True
                                                rDistance = ComponentMath.CalcDistance(pt1, tpt)
                                                tSecondPoint = tpt
                                            End If
                                        End If
                                    Else
                                        ' The inner side line did not give an accepted crossing,
                                        ' so IntObj1 is refilled with the outer side line for the
                                        ' same test.
                                        CadObj.GetObjValue(IntObj1, fno + 2, fids(i))
                                        tpt1 = ComponentMath.GetTowLineIntersecPt(pt1, pt2, IntObj1.ps(0), IntObj1.ps(1))
                                        If type = 0 OrElse Wall = False Then
                                            If ComponentMath.IsSamePoint(tpt1, pt1) Then Continue For
                                            If ComponentMath.IsSamePoint(tpt1, pt2) Then Continue For
                                        End If
                                        If ComponentMath.IsLineLineBreak(pt1, pt2, IntObj1.ps(0), IntObj1.ps(1), tpt1) Then
                                            If ComponentMath.CalcDistance(pt1, tpt) < ComponentMath.CalcDistance(pt2, tpt) Then
                                                If lDistance > ComponentMath.CalcDistance(pt2, tpt) Then
                                                    YL = True
                                                    lDistance = ComponentMath.CalcDistance(pt2, tpt)
                                                    tFirstPoint = tpt
                                                End If
                                            Else
                                                If rDistance > ComponentMath.CalcDistance(pt1, tpt) Then
                                                    YL = True
                                                    rDistance = ComponentMath.CalcDistance(pt1, tpt)
                                                    tSecondPoint = tpt
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Else
                ' Arc wall: the centre and radius come from the bounding rectangle, and the stored
                ' angles are mapped with 360 minus the angle, which swaps start and end. StartAng
                ' 30 and EndAng 120 give a start of 240 and an end of 330. CreateWall, CopyWall
                ' and ReDraw use the same mapping.
                Dim ArcBlock1 As PointDouble = ComponentMath.GetOriginPtByMbr(cbObj.DblMbr)
                Dim ArcBlock2 As Double = ComponentMath.GetRadiusByMbr(cbObj.DblMbr)
                Dim ArcBlock4 As Double = 360 - CType(cbObj, ArcBlock).EndAng
                Dim ArcBlock3 As Double = 360 - CType(cbObj, ArcBlock).StartAng
                Dim ExPly As Integer = CInt(DBOperationClass.GetWallPlyByType(theRec.type) / 2)
                ' GetWallAreaObj gives the outline of the arc wall, and IsVisible tests whether
                ' each current end of the segment lies inside it.
                Dim Area As GraphicsBlock = GetWallAreaObj(fno, fids(i))
                ' Both ends inside the arc wall means the segment is covered, so both points are
                ' cleared. With one end inside, that end moves to the first arc crossing that
                ' IsArcLineBreak accepts.
                If LayerObjectClass.IsVisible(Area, tFirstPoint) AndAlso _
                        LayerObjectClass.IsVisible(Area, tSecondPoint) Then
                    pt1 = Nothing : pt2 = Nothing
                    Exit Sub
                ElseIf LayerObjectClass.IsVisible(Area, tFirstPoint) Then
                    Dim tPts() As PointDouble = Nothing
                    ComponentMath.GetArcLineIntersectPt(tFirstPoint, tSecondPoint, _
                        ArcBlock1, ArcBlock2, ArcBlock4, ArcBlock3, tPts)
                    If tPts Is Nothing Then Continue For
                    For j As Integer = 0 To tPts.Length - 1
                        If ComponentMath.IsArcLineBreak(ArcBlock1, ArcBlock2, ArcBlock4, ArcBlock3, tFirstPoint, tSecondPoint, tPts(j)) Then
                            YL = True
                            tFirstPoint = tPts(j)
                            Exit For
                        End If
                    Next
                ElseIf LayerObjectClass.IsVisible(Area, tSecondPoint) Then
                    Dim tPts() As PointDouble = Nothing
                    ComponentMath.GetArcLineIntersectPt(tFirstPoint, tSecondPoint, _
                       ArcBlock1, ArcBlock2, ArcBlock4, ArcBlock3, tPts)
                    If tPts Is Nothing Then Continue For
                    For j As Integer = 0 To tPts.Length - 1
                        If ComponentMath.IsArcLineBreak(ArcBlock1, ArcBlock2, ArcBlock4, ArcBlock3, tFirstPoint, tSecondPoint, tPts(j)) Then
                            YL = True
                            tSecondPoint = tPts(j)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        ' No rule moved an end, so the simpler side-line fallback runs with the same candidate
        ' fids. Otherwise the trimmed ends are written back.
        If Not YL Then
            YCLine1(pt1, pt2, fno, fids)
        Else : pt1 = tFirstPoint : pt2 = tSecondPoint
        End If
    End Sub

    Private Sub YCLine1(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
            ByVal fno As Integer, ByVal fids() As Integer)
        ' Fallback trim that stops at the first existing straight wall whose inner line, or else
        ' outer line, crosses the segment away from its ends. The direction from pt1 to the
        ' crossing is compared with the direction from the crossing to the centre-line crossing.
        ' The same direction means the wall's centre lies further on, so the segment's end is cut
        ' back to the crossing; otherwise its start moves there.
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim tpt As New PointDouble
        Dim cbObj As GraphicsBlock = Nothing
        Dim lDistance As Double = Double.MaxValue, rDistance As Double = Double.MaxValue
        Dim tFirstPoint As PointDouble = pt1, tSecondPoint As PointDouble = pt2
        Dim theRec As New GraphyRec() : Dim YL As Boolean = False
        For i As Integer = 0 To fids.Length - 1
            ' Only the inner-layer object of each fid is read here; arcs fail the type check and
            ' are passed over.
            cbObj = CadObj.GetObjValue(fno + 1, fids(i))
            If cbObj Is Nothing Then Continue For
            If TypeOf (cbObj) Is PolyLineBlock Then
                With CType(cbObj, PolyLineBlock)
                    tpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, .ps(0), .ps(1))
                    If ComponentMath.IsLineLineBreak(pt1, pt2, .ps(0), .ps(1), tpt) Then
                        Dim Line2 As New PolyLineBlock
                        Dim crpt As New PointDouble
                        CadObj.GetObjValue(Line2, fno, fids(i))
                        If Line2 Is Nothing Or Line2.ps Is Nothing Then Continue For
                        If ComponentMath.IsSamePoint(Line2.ps(0), Line2.ps(1)) Then Continue For
                        crpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, Line2.ps(0), Line2.ps(1))
                        ' A crossing at an existing end point does not change the segment, so that
                        ' wall is skipped.
                        If ComponentMath.IsSamePoint(pt1, tpt) Or ComponentMath.IsSamePoint(pt2, tpt) Then Continue For
                        Dim AngleA As Double = ComponentMath.GetLineAngle(pt1, tpt)
                        Dim AngleB As Double = ComponentMath.GetLineAngle(pt2, tpt)
                        Dim AngleC As Double = ComponentMath.GetLineAngle(tpt, crpt)
                        ' For example, with pt1=(0,0), pt2=(1000,0), crossing (400,0) and centre
                        ' crossing (520,0), both directions point along +x. The end becomes
                        ' (400,0), leaving the segment from 0 to 400.
                        If ComponentMath.IsSameAngle1(AngleA, AngleC) Then
                            YL = True
                            tSecondPoint = tpt
                            Exit For
                        Else
                            YL = True
                            tFirstPoint = tpt
                            Exit For
                        End If
                    End If
                    ' Reached only when the inner line gave no accepted crossing; the outer line
                    ' of the same fid then gets the same test.
                    cbObj = CadObj.GetObjValue(fno + 2, fids(i))
                    If cbObj Is Nothing Then Continue For
                    With CType(cbObj, PolyLineBlock)
                        tpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, .ps(0), .ps(1))
                        If ComponentMath.IsLineLineBreak(pt1, pt2, .ps(0), .ps(1), tpt) Then
                            Dim Line2 As New PolyLineBlock
                            Dim crpt As New PointDouble
                            CadObj.GetObjValue(Line2, fno, fids(i))
                            If Line2 Is Nothing Or Line2.ps Is Nothing Then Continue For
                            If ComponentMath.IsSamePoint(Line2.ps(0), Line2.ps(1)) Then Continue For
                            crpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, Line2.ps(0), Line2.ps(1))
                            If ComponentMath.IsSamePoint(pt1, tpt) Or ComponentMath.IsSamePoint(pt2, tpt) Then Continue For
                            Dim AngleA As Double = ComponentMath.GetLineAngle(pt1, tpt)
                            Dim AngleB As Double = ComponentMath.GetLineAngle(pt2, tpt)
                            Dim AngleC As Double = ComponentMath.GetLineAngle(tpt, crpt)
                            If ComponentMath.IsSameAngle1(AngleA, AngleC) Then
                                YL = True
                                tSecondPoint = tpt
                                Exit For
                            Else
                                YL = True
                                tFirstPoint = tpt
                                Exit For
                            End If
                        End If
                    End With
                End With
            End If
        Next
        ' With no hit, the closing-line fallback YCLine2 runs. Otherwise all three statements
        ' after Else, the write-back and the exit, belong to the single-line Else.
        If Not YL Then YCLine2(pt1, pt2, fno, fids) Else pt1 = tFirstPoint : pt2 = tSecondPoint : Exit Sub
    End Sub

    Private Sub YCLine2(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, _
      ByVal fno As Integer, ByVal fids() As Integer)
        ' Last fallback. It considers only fids whose inner-layer record has type -1, the
        ' closing-line marker. The first crossing cuts the segment: for a closing line, by
        ' distance; for the outer-layer object with the same fid, by the direction rule of
        ' YCLine1. Unlike the other passes, it always writes pt1 and pt2 back, unchanged when
        ' nothing was hit.
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim tpt As New PointDouble
        Dim cbObj As GraphicsBlock = Nothing
        Dim lDistance As Double = Double.MaxValue, rDistance As Double = Double.MaxValue
        Dim tFirstPoint As PointDouble = pt1, tSecondPoint As PointDouble = pt2
        Dim theRec As New GraphyRec()
        For i As Integer = 0 To fids.Length - 1
            cbObj = CadObj.GetObjValue(fno + 1, fids(i), theRec)
            If theRec.type = -1 Then
                If cbObj Is Nothing Then Continue For
                If TypeOf (cbObj) Is PolyLineBlock Then
                    With CType(cbObj, PolyLineBlock)
                        tpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, .ps(0), .ps(1))
                        If ComponentMath.IsLineLineBreak(pt1, pt2, .ps(0), .ps(1), tpt) Then
                            Dim FirstDistance As Double = ComponentMath.CalcDistance(pt1, tpt)
                            Dim SecondDistance As Double = ComponentMath.CalcDistance(pt2, tpt)
                            ' The crossing is farther from pt1, so the end is cut. For example,
                            ' pt1=(0,0), pt2=(1000,0) and tpt=(800,0) give 800>200, and the
                            ' segment becomes 0..800.
                            If FirstDistance > SecondDistance Then
                                tSecondPoint = tpt : Exit For
                            Else : tFirstPoint = tpt : Exit For
                            End If
                        End If
                        ' The closing line did not cross, so the object with the same fid on the
                        ' outer layer is tested with the angle rule instead.
                        cbObj = CadObj.GetObjValue(fno + 2, fids(i))
                        If cbObj Is Nothing Then Continue For
                        With CType(cbObj, PolyLineBlock)
                            tpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, .ps(0), .ps(1))
                            If ComponentMath.IsLineLineBreak(pt1, pt2, .ps(0), .ps(1), tpt) Then
                                Dim Line1 As New PolyLineBlock
                                Dim crpt As New PointDouble
                                CadObj.GetObjValue(Line1, fno, fids(i))
                                If Line1 Is Nothing Or Line1.ps Is Nothing Then Continue For
                                If ComponentMath.IsSamePoint(Line1.ps(0), Line1.ps(1)) Then Continue For
                                crpt = ComponentMath.GetTowLineIntersecPt(pt1, pt2, Line1.ps(0), Line1.ps(1))
                                Dim AngleA As Double = ComponentMath.GetLineAngle(pt1, tpt)
                                Dim AngleB As Double = ComponentMath.GetLineAngle(pt2, tpt)
                                Dim AngleC As Double = ComponentMath.GetLineAngle(tpt, crpt)
                                If ComponentMath.IsSameAngle1(AngleA, AngleC) Then
                                    tSecondPoint = tpt : Exit For
                                Else : tFirstPoint = tpt : Exit For
                                End If
                            End If
                        End With
                    End With
                End If
            End If
        Next
        pt1 = tFirstPoint : pt2 = tSecondPoint
    End Sub


    ''' <summary>
    ''' 判断线是否平行，循环重叠
    ''' </summary>
    Public Function Parallel(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Ply As Integer, _
                      ByRef rpt1 As PointDouble, ByRef rpt2 As PointDouble, ByVal ply2 As Integer) As Boolean
        ' Overlap test for the existing line pt1-pt2 and the new segment rpt1-rpt2, given their
        ' two thicknesses. It returns False when the lines are not parallel or do not overlap.
        ' When it returns True, rpt1/rpt2 are unchanged (the lines only touch end to end), both
        ' Nothing (the new segment is covered), or one of them moved to where the overlap ends.
        If ComponentMath.IsParallel(pt1, pt2, rpt1, rpt2) = False Then Return False
        ' Cases A1 to A4 handle a shared end point. Each angle is measured from the far end toward
        ' the shared point, so equal angles mean both lines leave that point in the same direction
        ' and overlap. Opposite directions leave the segment unchanged.
        If ComponentMath.IsSamePoint(pt1, rpt1) Then 'A1
            Dim AngleA As Double = ComponentMath.GetLineAngle(pt2, pt1)
            Dim AngleB As Double = ComponentMath.GetLineAngle(rpt2, rpt1)
            ' Angles count as equal when their raw difference, in GetLineAngle's units, is below
            ' 0.1.
            If Math.Abs(AngleA - AngleB) < 0.1 Then
                rpt1 = Nothing : rpt2 = Nothing
            End If
            Return True
        ElseIf ComponentMath.IsSamePoint(pt1, rpt2) Then 'A2
            Dim AngleA As Double = ComponentMath.GetLineAngle(pt2, pt1)
            Dim AngleB As Double = ComponentMath.GetLineAngle(rpt1, rpt2)
            If Math.Abs(AngleA - AngleB) < 0.1 Then
                rpt1 = Nothing : rpt2 = Nothing
            End If
            Return True
        ElseIf ComponentMath.IsSamePoint(pt2, rpt1) Then 'A3
            Dim AngleA As Double = ComponentMath.GetLineAngle(pt1, pt2)
            Dim AngleB As Double = ComponentMath.GetLineAngle(rpt2, rpt1)
            If Math.Abs(AngleA - AngleB) < 0.1 Then
                rpt1 = Nothing : rpt2 = Nothing
            End If
            Return True
        ElseIf ComponentMath.IsSamePoint(pt2, rpt2) Then 'A4
            Dim AngleA As Double = ComponentMath.GetLineAngle(pt1, pt2)
            Dim AngleB As Double = ComponentMath.GetLineAngle(rpt1, rpt2)
            If Math.Abs(AngleA - AngleB) < 0.1 Then
                rpt1 = Nothing : rpt2 = Nothing
            End If
            Return True
        Else
            Dim temp1 As Double, Flag As Integer = 0
            ' Each thickness is halved with CInt, which rounds half to even. 240 and 370 give 120
            ' and 185, so lines more than 305 apart do not overlap.
            Ply = CInt(Ply / 2) : ply2 = CInt(ply2 / 2)
            ' The lines are already known to be parallel, so the distance from one point of the
            ' existing line to the new line is their spacing.
            temp1 = ComponentMath.GetPtToLine(rpt1, rpt2, pt1)
            If temp1 > (Ply + ply2) Then Return False
            If Math.Abs(temp1 - 0) < 0.05 Or temp1 <= Ply + ply2 Then
                Dim tareBr As New PointDouble
                ' The existing end points are projected onto the new segment. If both fall inside
                ' it, the method returns False. If one does, that projection is kept in tareBr as
                ' the edge of the overlap.
                Dim Pt10 As PointDouble = ComponentMath.NormalLineInterSect(pt1, rpt1, rpt2)
                Dim Pt11 As PointDouble = ComponentMath.NormalLineInterSect(pt2, rpt1, rpt2)
                If ComponentMath.IsBreakLine(rpt1, rpt2, Pt10) AndAlso ComponentMath.IsBreakLine(rpt1, rpt2, Pt11) Then Return False
                If ComponentMath.IsBreakLine(rpt1, rpt2, Pt10) Then
                    tareBr = Pt10 : Flag = 1
                ElseIf ComponentMath.IsBreakLine(rpt1, rpt2, Pt11) Then
                    tareBr = Pt11 : Flag = 1
                End If
                ' The new end points are then projected onto the existing line. With no existing
                ' end inside the new segment (Flag 0), the segment is covered only if both
                ' projections fall inside the existing line; in that case both points are cleared.
                Pt10 = ComponentMath.NormalLineInterSect(rpt1, pt1, pt2)
                Pt11 = ComponentMath.NormalLineInterSect(rpt2, pt1, pt2)
                If Flag = 0 Then
                    If ComponentMath.IsBreakLine(pt1, pt2, Pt10) AndAlso ComponentMath.IsBreakLine(pt1, pt2, Pt11) Then
                        rpt1 = Nothing : rpt2 = Nothing : Return True
                    End If
                    Return False
                End If
                ' Partial overlap: whichever new end projects inside the existing line is moved to
                ' tareBr. Moving rpt2 falls through to the final Return True.
                If ComponentMath.IsBreakLine(pt1, pt2, Pt10) Then
                    rpt1 = tareBr : Return True
                ElseIf ComponentMath.IsBreakLine(pt1, pt2, Pt11) Then
                    rpt2 = tareBr
                Else : Return False
                End If
            Else : Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Redraws the doors, windows and girders attached to a wall after the wall has been redrawn.
    ''' GetWalltoCptF finds them again from the wall object, and each component is redrawn with the
    ''' type read from its own record.
    ''' </summary>
    Private Sub ReCurWallCpt(ByVal wfno As Integer, ByVal WallObj As GraphicsBlock)
        Dim Cfnos() As Integer, Cfids() As Integer
        Dim fno As Integer = 0
        Cfnos = Nothing : Cfids = Nothing
        Dim theRec As GraphyRec
        GetWalltoCptF(wfno, WallObj, Cfnos, Cfids)
        If Cfnos Is Nothing Or Cfids Is Nothing Then Exit Sub
        For i As Integer = 0 To Cfnos.Length - 1
            If Cfnos(i) = DoorClass.MCNO Then
                ' The component's layer is recomputed for each entry from the wall layer and the
                ' component code.
                Dim DoorCpt As New SetMCDClass() : fno = LayerObjectClass.Swalefno(wfno, DoorClass.MCNO)
                theRec = New GraphyRec()
                CadObj.GetRecByfid(fno, Cfids(i), theRec)
                DoorCpt.ReDrawByWallfid(CadObj, Cfids(i), theRec.type)
            ElseIf Cfnos(i) = QFGGirderClass.QFGLCNO Then
                Dim GirderCpt As New QFGGirderClass() : fno = LayerObjectClass.Swalefno(wfno, QFGGirderClass.QFGLCNO)
                Dim girder As New GraphyRec()
                CadObj.GetRecByfid(fno, Cfids(i), girder)
                GirderCpt.ReDrawByWallfid(CadObj, Cfids(i), girder.type)
            End If
        Next
    End Sub

    Public Sub YCLArc1(ByVal OriginPt As PointDouble, ByVal R As Double, ByRef sAng As Double, ByRef eAng As Double, _
         ByVal fno As Integer, ByVal type As Integer)
        ' Checks an arc against straight walls on layer fno. It computes the arc's two end points
        ' and, for each straight wall found in the arc's bounding rectangle, turns the wall area
        ' into a GraphicsPath and tests whether those ends lie inside. sAng and eAng change only
        ' when both ends fall inside one wall, and then both become 0.
        Dim Mbr As MBRVar = Nothing
        Dim fids() As Integer = Nothing
        Dim tpa As PointDouble, tpc As PointDouble = Nothing
        LayerObjectClass.GetMbrValue(OriginPt, R, sAng, eAng, Mbr)
        Dim ply As Integer = DBOperationClass.GetWallPlyByType(type)
        LayerObjectClass.GetObjfidsBymbr(CadObj, Mbr, fno, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim interpt As New PointDouble
        Dim teamObj As GraphicsBlock = Nothing
        Dim theRec As New GraphyRec()
        ' tpa and tpc are the arc's end points at sAng and eAng on radius R around OriginPt.
        tpa = ComponentMath.GetExtendPt(OriginPt, R, sAng)
        tpc = ComponentMath.GetExtendPt(OriginPt, R, eAng)
        For i As Integer = 0 To fids.Length - 1
            teamObj = CadObj.GetObjValue(fno, fids(i), theRec)
            If teamObj Is Nothing Then Continue For
            If TypeOf (teamObj) Is PolyLineBlock Then
                Dim Area As GraphicsBlock = GetWallAreaObj(fno, fids(i))
                Dim cpath As New GraphicsPath
                '转化graphyblock为相应的矢量图形
                LayerObjectClass.GraphyTransPath(Area, cpath)
                ' GraphicsPath.IsVisible tests whether a point is inside the filled path. The
                ' points are first converted to Point by PointDblToPoint.
                If cpath.IsVisible(ComponentMath.PointDblToPoint(tpa)) AndAlso _
                         cpath.IsVisible(ComponentMath.PointDblToPoint(tpc)) Then
                    sAng = 0 : eAng = 0
                    Exit Sub
                ElseIf cpath.IsVisible(ComponentMath.PointDblToPoint(tpa)) Then
                    Dim BegPt As New PointDouble, EndPt As New PointDouble
                    teamObj.GetBegEndPoint(BegPt, EndPt)
                ElseIf cpath.IsVisible(ComponentMath.PointDblToPoint(tpc)) Then

                End If
                Dim ExPly As Integer = CInt(DBOperationClass.GetWallPlyByType(theRec.type) / 2)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Draws a straight wall on layer fno. The ByVal points are trimmed in place by YCLLine; the
    ''' draw stops if either point was cleared or the two coincide. The AdjustClass steps then run
    ''' in order on the two-point rPS array, and a False from adjust.YCLLine ends the draw before
    ''' LineBreak, Adjust and ApendWall.
    ''' </summary>
    Public Sub DrawCADWall(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fno As Integer, ByVal type As Integer)
        YCLLine(pt1, pt2, fno, type)
        If ComponentMath.IsPtDblNothing(pt1) Or ComponentMath.IsPtDblNothing(pt2) Then Exit Sub
        If ComponentMath.IsSamePoint(pt1, pt2) Then Exit Sub
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, fno, ProjectPath, ReckonObj)
        ReDim adjust.rPS(1)
        adjust.rPS(0) = pt1 : adjust.rPS(1) = pt2
        If Not adjust.YCLLine() Then Exit Sub
        adjust.LineBreak() : adjust.Adjust() : adjust.ApendWall() : adjust = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as DrawCADWall but always on the RealQCNO layer; the cleared-point and zero-length
    ''' checks are done in ApendWall.
    ''' </summary>
    Public Sub DrawNewWall(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        YCLLine(pt1, pt2, RealQCNO, type)
        ApendWall(pt1, pt2, type)
    End Sub

    Private Sub ApendWall(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        If ComponentMath.IsPtDblNothing(pt1) Or ComponentMath.IsPtDblNothing(pt2) Then Exit Sub
        If ComponentMath.IsSamePoint(pt1, pt2) Then Exit Sub
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, RealQCNO, ProjectPath, ReckonObj)
        ReDim adjust.rPS(1)
        adjust.rPS(0) = pt1 : adjust.rPS(1) = pt2
        If Not adjust.YCLLine() Then Exit Sub
        adjust.LineBreak() : adjust.Adjust() : adjust.ApendWall() : adjust = Nothing
    End Sub

    ''' <summary>
    ''' Redraws an existing wall under its fid. The segment is trimmed first, and the edit is
    ''' abandoned if either end was cleared. The four pen codes are passed through to
    ''' AdjustClass.EditWall unchanged.
    ''' </summary>
    Public Sub DrawEidtWall(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, _
                      ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer, _
                      ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                      ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        YCLLine(pt1, pt2, fno, type)
        If ComponentMath.IsPtDblNothing(pt1) Or ComponentMath.IsPtDblNothing(pt2) Then Exit Sub
        EditWall(fno, fid, pt1, pt2, type, id, pencode1, pencode2, pencode3, pencode4)
    End Sub

    Private Sub EditWall(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, _
                       ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer, _
                         ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                         ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        ' The geometry steps run before the layout parameters are read, so they have already run
        ' even when the parameter lookup below ends the method.
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, fno, ProjectPath, ReckonObj)
        ReDim adjust.rPS(1)
        adjust.rPS(0) = pt1 : adjust.rPS(1) = pt2
        adjust.YCLLine() : adjust.LineBreak() : adjust.Adjust()
        Dim wType As String = "", uwtype As String = ""
        Dim ubtypes As String = "", rebtype As String = ""
        Dim Cpt_wtype As Integer = 0
        Dim sp As New PointDouble, ep As New PointDouble, theRec As New GraphyRec()
        ' Callers pass the wall record's status as id. GetProperType(id) selects the parameter
        ' source. With 0, the strings stay empty and Cpt_wtype is 1. With 1, the parameters are
        ' looked up by id and type, and ubtypes copies uwtype. With 2, the PolyLineBlock overload
        ' also fills sp and ep. Any other value, or a failed lookup, ends the method without
        ' editing.
        Dim ypid As Integer = LayParamClass.GetProperType(id)
        If ypid = 0 Then
            Cpt_wtype = 1
        ElseIf ypid = 1 Then
            If Not LayParamClass.GetLayParam(id, type, uwtype, wType, rebtype) Then Exit Sub
            ubtypes = uwtype
        ElseIf ypid = 2 Then
            If Not LayParamClass.GetLayParam(New PolyLineBlock, id, sp, uwtype, ep, ubtypes, wType, rebtype) Then Exit Sub
        Else
            Exit Sub
        End If
        adjust.EditWall(fid, sp, uwtype, ep, ubtypes, wType, rebtype, Cpt_wtype, _
                        pencode1, pencode2, pencode3, pencode4) : adjust = Nothing
    End Sub

    ''' <summary>
    ''' Copy version of DrawEidtWall: the same trim and abort check, then ApendCopyWall adds a new
    ''' wall instead of editing the fid.
    ''' </summary>
    Public Sub DrawCopyWall(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, _
                    ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer, _
                    ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                    ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        YCLLine(pt1, pt2, fno, type)
        If ComponentMath.IsPtDblNothing(pt1) Or ComponentMath.IsPtDblNothing(pt2) Then Exit Sub
        ApendCopyWall(fno, fid, pt1, pt2, type, id, pencode1, pencode2, pencode3, pencode4)
    End Sub

    Private Sub ApendCopyWall(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, _
                       ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer, _
                         ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                         ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        ' Same parameter selection as EditWall. The result goes to AdjustClass.ApendCopyWall,
        ' which does not take the fid.
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, fno, ProjectPath, ReckonObj)
        ReDim adjust.rPS(1)
        adjust.rPS(0) = pt1 : adjust.rPS(1) = pt2
        adjust.YCLLine() : adjust.LineBreak() : adjust.Adjust()
        Dim wType As String = "", uwtype As String = ""
        Dim ubtypes As String = "", rebtype As String = ""
        Dim Cpt_wtype As Integer = 0
        Dim sp As New PointDouble, ep As New PointDouble, theRec As New GraphyRec()
        Dim ypid As Integer = LayParamClass.GetProperType(id)
        If ypid = 0 Then
            Cpt_wtype = 1
        ElseIf ypid = 1 Then
            If Not LayParamClass.GetLayParam(id, type, uwtype, wType, rebtype) Then Exit Sub
            ubtypes = uwtype
        ElseIf ypid = 2 Then
            If Not LayParamClass.GetLayParam(New PolyLineBlock, id, sp, uwtype, ep, ubtypes, wType, rebtype) Then Exit Sub
        Else
            Exit Sub
        End If
        adjust.ApendCopyWall(sp, uwtype, ep, ubtypes, wType, rebtype, Cpt_wtype, pencode1, pencode2, pencode3, pencode4) : adjust = Nothing

    End Sub

#Region "弧墙"
    ''' <summary>
    ''' Arc version of DrawNewWall on RealQCNO: the arc is stored in rArcs, and YCLArc, ArcBreak,
    ''' Adjust and ApendWall run in order. AddCloseLine runs last, so it counts the walls present on
    ''' RealQCNO after the append.
    ''' </summary>
    Public Sub DrawNewArcWall(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, RealQCNO, ProjectPath, ReckonObj)
        adjust.rArcs.OriginPt = OriginPt : adjust.rArcs.Radius = Radius
        adjust.rArcs.StartAngle = StartAngle : adjust.rArcs.EndAngle = EndAngle
        adjust.YCLArc() : adjust.ArcBreak() : adjust.Adjust() : adjust.ApendWall() : AddCloseLine(OriginPt, Radius, StartAngle, EndAngle, type) : adjust = Nothing
    End Sub

    ''' <summary>
    ''' Arc edit. It follows EditWall, but the ypid 2 lookup uses the ArcBlock overload, and closing
    ''' lines are added afterwards. AddCloseLine always works on RealQCNO, whatever fno is.
    ''' </summary>
    Public Sub DrawEidtArcWall(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, _
                               ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, _
                               ByVal type As Integer, ByVal id As Integer, _
                            ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                            ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, fno, ProjectPath, ReckonObj)
        adjust.rArcs.OriginPt = OriginPt : adjust.rArcs.Radius = Radius
        adjust.rArcs.StartAngle = StartAngle : adjust.rArcs.EndAngle = EndAngle
        adjust.YCLArc() : adjust.ArcBreak() : adjust.Adjust()
        Dim wType As String = "", uwtype As String = ""
        Dim ubtypes As String = "", rebtype As String = ""
        Dim Cpt_wtype As Integer = 0
        Dim sp As New PointDouble, ep As New PointDouble
        Dim ypid As Integer = LayParamClass.GetProperType(id)
        If ypid = 0 Then
            Cpt_wtype = 1
        ElseIf ypid = 1 Then
            If Not LayParamClass.GetLayParam(id, type, uwtype, wType, rebtype) Then Exit Sub
            ubtypes = uwtype
        ElseIf ypid = 2 Then
            If Not LayParamClass.GetLayParam(New ArcBlock, id, sp, uwtype, ep, ubtypes, wType, rebtype) Then Exit Sub
        Else
            Exit Sub
        End If
        adjust.EditWall(fid, sp, uwtype, ep, ubtypes, wType, rebtype, Cpt_wtype, _
                           pencode1, pencode2, pencode3, pencode4)
        AddCloseLine(OriginPt, Radius, StartAngle, EndAngle, type) : adjust = Nothing
    End Sub

    ''' <summary>
    ''' Arc copy: the parameter selection of ApendCopyWall, then closing lines for the new arc on
    ''' RealQCNO.
    ''' </summary>
    Public Sub DrawCopyArcWall(ByVal fno As Integer, ByVal fid As Integer, ByVal OriginPt As PointDouble, _
                           ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, _
                           ByVal type As Integer, ByVal id As Integer, _
                        ByVal pencode1 As Integer, ByVal pencode2 As Integer, _
                        ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        Dim adjust As New AdjustClass
        adjust.InitAdjust(CadObj, type, fno, ProjectPath, ReckonObj)
        adjust.rArcs.OriginPt = OriginPt : adjust.rArcs.Radius = Radius
        adjust.rArcs.StartAngle = StartAngle : adjust.rArcs.EndAngle = EndAngle
        adjust.YCLArc() : adjust.ArcBreak() : adjust.Adjust()
        Dim wType As String = "", uwtype As String = ""
        Dim ubtypes As String = "", rebtype As String = ""
        Dim Cpt_wtype As Integer = 0
        Dim sp As New PointDouble, ep As New PointDouble
        Dim ypid As Integer = LayParamClass.GetProperType(id)
        If ypid = 0 Then
            Cpt_wtype = 1
        ElseIf ypid = 1 Then
            If Not LayParamClass.GetLayParam(id, type, uwtype, wType, rebtype) Then Exit Sub
            ubtypes = uwtype
        ElseIf ypid = 2 Then
            If Not LayParamClass.GetLayParam(New ArcBlock, id, sp, uwtype, ep, ubtypes, wType, rebtype) Then Exit Sub
        Else
            Exit Sub
        End If
        adjust.ApendCopyWall(sp, uwtype, ep, ubtypes, wType, rebtype, Cpt_wtype, pencode1, pencode2, pencode3, pencode4)
        AddCloseLine(OriginPt, Radius, StartAngle, EndAngle, type) : adjust = Nothing
    End Sub

    ''' <summary>
    ''' 绘制新弧墙添加内还外还弧CAD线
    ''' </summary>
    Private Sub AddCloseLine(ByVal Orightpt As PointDouble, ByVal Radius As Double, _
                        ByVal StartAng As Double, ByVal EndAng As Double, ByVal type As Integer)
        ' Adds a straight closing line across the wall thickness at each arc end where exactly one
        ' centre-layer wall ends. The line joins the inner arc (Radius minus half thickness) to
        ' the outer arc (Radius plus half thickness). Radius 3000 with thickness 240 gives a line
        ' from radius 2880 to 3120. Each line gets a new fid, record type -1 and the layer pen
        ' code for the type.
        Dim fids() As Integer = Nothing, IntCount As Integer, OutCount As Integer
        ' thePts receives the two end points of the centre arc; walls ending at either of them are
        ' counted below.
        Dim thePts(1) As PointDouble : ComponentMath.GetArcTowPs(Orightpt, Radius, StartAng, EndAng, thePts)
        Dim ply As Integer = CInt(DBOperationClass.GetWallPlyByType(type) / 2)
        Dim mbr As New MBRVar() : LayerObjectClass.GetMbrValue(Orightpt, Radius, StartAng, EndAng, mbr)
        CadObj.GetLayerObj(RealQCNO, mbr.XMax, mbr.YMax, mbr.XMin, mbr.YMin, fids, True)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        IntCount = 0 : OutCount = 0
        For i As Integer = 0 To fids.Length - 1
            Dim theObj2 As GraphicsBlock = CadObj.GetObjValue(RealQCNO, fids(i))
            If theObj2 Is Nothing Then Continue For
            Dim thePt1 As New PointDouble, thePt2 As New PointDouble
            ComponentMath.GetBegEndPt(theObj2, thePt1, thePt2)
            ' A wall counts for an end if either of its end points matches that arc end. A count
            ' of 1 means only one wall ends there, and only then is a closing line drawn.
            If ComponentMath.IsSamePoint(thePt1, thePts(0)) OrElse ComponentMath.IsSamePoint(thePt2, thePts(0)) Then
                IntCount += 1
            End If
            If ComponentMath.IsSamePoint(thePt1, thePts(1)) OrElse ComponentMath.IsSamePoint(thePt2, thePts(1)) Then
                OutCount += 1
            End If
        Next
        Dim LineIntPts(1) As PointDouble, LineOutPts(1) As PointDouble
        ' The same angles on radii reduced and increased by half the thickness give the matching
        ' inner and outer end points.
        ComponentMath.GetArcTowPs(Orightpt, Radius - ply, StartAng, EndAng, LineIntPts)
        ComponentMath.GetArcTowPs(Orightpt, Radius + ply, StartAng, EndAng, LineOutPts)
        ' The single record is reused for both lines; only fid is renewed. Type -1 is the marker
        ' that DeleteCloseLine and YCLine2 look for.
        Dim theRec As New GraphyRec() : theRec.type = -1
        If IntCount = 1 Then
            theRec.fid = ProjFid.NextVal()
            AddLine(RealQCNO1, theRec, LineIntPts(0), LineOutPts(0), 0)
            Dim theCode As Integer = DBOperationClass.GetLayPenCode(type)
            CadObj.SetGraphyColor(RealQCNO1, theRec.fid, theCode)
        End If
        If OutCount = 1 Then
            theRec.fid = ProjFid.NextVal()
            AddLine(RealQCNO1, theRec, LineIntPts(1), LineOutPts(1), 0)
            Dim theCode As Integer = DBOperationClass.GetLayPenCode(type)
            CadObj.SetGraphyColor(RealQCNO1, theRec.fid, theCode)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Builds a wall from an existing object on layer fno. A PolyLineBlock gives a straight wall
    ''' from its first two points. Any other object is cast to ArcBlock and drawn as an arc wall,
    ''' with the start and end angles swapped through 360 minus the angle.
    ''' </summary>
    Public Sub CreateWall(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim theObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If theObj Is Nothing Then Exit Sub
        If TypeOf (theObj) Is PolyLineBlock Then
            Dim theObj1 As PolyLineBlock = CType(theObj, PolyLineBlock)
            DrawNewWall(theObj1.ps(0), theObj1.ps(1), type)
        Else
            Dim theObj2 As ArcBlock = CType(theObj, ArcBlock)
            DrawNewArcWall(ComponentMath.GetOriginPtByMbr(theObj2.DblMbr), ComponentMath.GetRadiusByMbr(theObj2.DblMbr), _
                           360 - theObj2.EndAng, 360 - theObj2.StartAng, type)
        End If
    End Sub

    ''' <summary>
    ''' Copies a wall at an offset. Its four pen codes are read from the wall's four layers, and a
    ''' missing object falls back to the centre pen code. A straight line has its two points offset
    ''' by GetLinePoint. An arc keeps its centre and angles, with the radius grown when outpt lies
    ''' outside the arc and shrunk otherwise. R 3000, offset 500 and outpt 3200 from the centre give
    ''' a radius of 3500.
    ''' </summary>
    Public Sub CopyWall(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As PointDouble, ByVal type As Integer)
        Dim theObj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If theObj Is Nothing Then Exit Sub
        Dim penocode, penocode1, penocode2, penocode3 As Integer
        Dim theObj1 As GraphicsBlock, theObj2 As GraphicsBlock, theObj3 As GraphicsBlock
        penocode = theObj.PenCode : penocode1 = theObj.PenCode : penocode2 = 0 : penocode3 = 0
        theObj1 = CadObj.GetObjValue(fno + 1, fid)
        If Not theObj1 Is Nothing Then penocode1 = theObj1.PenCode Else penocode1 = penocode
        theObj2 = CadObj.GetObjValue(fno + 2, fid)
        If Not theObj2 Is Nothing Then penocode2 = theObj2.PenCode Else penocode2 = penocode
        theObj3 = CadObj.GetObjValue(fno + 3, fid)
        If Not theObj3 Is Nothing Then penocode3 = theObj3.PenCode Else penocode3 = penocode
        If TypeOf (theObj) Is PolyLineBlock Then
            Dim theLine As PolyLineBlock = CType(theObj, PolyLineBlock)
            Dim spt As PointDouble = theLine.ps(0)
            Dim ept As PointDouble = theLine.ps(1)
            ComponentMath.GetLinePoint(spt, ept, OffLength, outpt)
            Dim theRec As New GraphyRec()
            CadObj.GetRecByfid(fno, fid, theRec)
            ' The record's status is passed as id, the value that selects the layout parameter
            ' source in ApendCopyWall.
            DrawCopyWall(fno, fid, spt, ept, type, theRec.status, penocode, penocode1, penocode2, penocode3)
        Else
            Dim theArc As ArcBlock = CType(theObj, ArcBlock)
            Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(theArc.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(theArc.DblMbr)
            Dim theRec As New GraphyRec()
            CadObj.GetRecByfid(fno, fid, theRec)
            If ComponentMath.CalcDistance(OriginPt, outpt) > Radius Then
                DrawCopyArcWall(fno, fid, OriginPt, Radius + OffLength, 360 - theArc.EndAng, 360 - theArc.StartAng, type, theRec.status, penocode, penocode1, penocode2, penocode3)
            Else
                DrawCopyArcWall(fno, fid, OriginPt, Radius - OffLength, 360 - theArc.EndAng, 360 - theArc.StartAng, type, theRec.status, penocode, penocode1, penocode2, penocode3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws every wall group tied to pubid. For each type/subtype pair it takes a snapshot of
    ''' the objects, records and four pen codes, removes all of them with DeleteWall1, and then
    ''' draws each one again under its old fid before redrawing its attached components. Removing
    ''' the whole group first means trimming during the redraw sees none of the old copies.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal thecadObj As CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = thecadObj
        Dim Type As Integer() = Nothing, subptype As Integer() = Nothing
        DBOperationClass.GetTypebyPubId(pubid, Type, subptype)
        If subptype Is Nothing Then Exit Sub
        For i As Integer = 0 To subptype.Length - 1
            ' The wall layer for this group is resolved from the pair's type together with the
            ' base wall number.
            Dim realfno As Integer = GetRealCNO(Type(i), QCNO), Objs() As Integer = Nothing
            GetFidsByType(realfno, CadObj, subptype(i), Objs)
            If Objs Is Nothing OrElse Objs.Length = 0 Then Continue For
            Dim theObjs() As GraphicsBlock = Nothing, theRecs() As GraphyRec = Nothing, penvalue() As Integer = Nothing
            Dim penvalue1() As Integer = Nothing, penvalue2() As Integer = Nothing, penvalue3() As Integer = Nothing : Dim cfaObj As GraphicsBlock = Nothing
            Dim cfaRec As GraphyRec = Nothing
            For j As Integer = 0 To Objs.Length - 1
                cfaObj = CadObj.GetObjValue(realfno, Objs(j))
                If cfaObj Is Nothing Then Continue For
                cfaRec = New GraphyRec()
                CadObj.GetRecByfid(realfno, Objs(j), cfaRec)
                ' The six snapshot arrays grow together, so index j refers to the same wall in
                ' each.
                If theObjs Is Nothing Then
                    ReDim Preserve theObjs(0) : ReDim Preserve theRecs(0)
                    ReDim Preserve penvalue(0) : ReDim Preserve penvalue1(0) : ReDim Preserve penvalue2(0) : ReDim Preserve penvalue3(0)
                Else
                    ReDim Preserve theObjs(theObjs.Length) : ReDim Preserve theRecs(theRecs.Length)
                    ReDim Preserve penvalue(penvalue.Length) : ReDim Preserve penvalue1(penvalue1.Length)
                    ReDim Preserve penvalue2(penvalue2.Length) : ReDim Preserve penvalue3(penvalue3.Length)
                End If
                theObjs(theObjs.Length - 1) = cfaObj : theRecs(theRecs.Length - 1) = cfaRec
                penvalue(penvalue.Length - 1) = cfaObj.PenCode
                Dim tempobj1 As GraphicsBlock = CadObj.GetObjValue(realfno + 1, Objs(j))
                ' A missing object on a side layer takes the centre object's pen code.
                If tempobj1 Is Nothing Then penvalue1(penvalue1.Length - 1) = cfaObj.PenCode Else penvalue1(penvalue1.Length - 1) = tempobj1.PenCode
                Dim tempobj2 As GraphicsBlock = CadObj.GetObjValue(realfno + 2, Objs(j))
                If tempobj2 Is Nothing Then penvalue2(penvalue2.Length - 1) = cfaObj.PenCode Else penvalue2(penvalue2.Length - 1) = tempobj2.PenCode
                Dim tempobj3 As GraphicsBlock = CadObj.GetObjValue(realfno + 3, Objs(j))
                If tempobj3 Is Nothing Then penvalue3(penvalue3.Length - 1) = cfaObj.PenCode Else penvalue3(penvalue3.Length - 1) = tempobj3.PenCode
            Next
            For j As Integer = 0 To theRecs.Length - 1
                DeleteWall1(realfno, theRecs(j).fid)
            Next
            For j As Integer = 0 To theObjs.Length - 1
                cfaObj = theObjs(j)
                If cfaObj Is Nothing Then Continue For
                If TypeOf (cfaObj) Is PolyLineBlock Then
                    Dim line As PolyLineBlock = CType(cfaObj, PolyLineBlock)
                    DrawEidtWall(realfno, theRecs(j).fid, line.ps(0), line.ps(1), _
                                theRecs(j).type, theRecs(j).status, penvalue(j), penvalue1(j), penvalue2(j), penvalue3(j))
                Else
                    Dim Arcs As ArcBlock = CType(cfaObj, ArcBlock)
                    DrawEidtArcWall(realfno, theRecs(j).fid, ComponentMath.GetOriginPtByMbr(Arcs.DblMbr), _
                                  ComponentMath.GetRadiusByMbr(Arcs.DblMbr), 360 - Arcs.EndAng, 360 - Arcs.StartAng, _
                                  theRecs(j).type, theRecs(j).status, penvalue(j), penvalue1(j), penvalue2(j), penvalue3(j))
                End If
                ReCurWallCpt(realfno, theObjs(j))
            Next
        Next

        ' The trace is reset and the view repainted once, after all groups are done.
        CadObj.ResetTracePS() : CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Changes the type of the given walls on RealQCNO. For each wall it keeps the geometry, the
    ''' fid, the status and, for each of the four layers, 1 if the pen code is even and 0 if odd. It
    ''' then deletes the walls and draws them again with the new type. Each pen becomes the new
    ''' layer pen code plus that value, so old pen 6 with new base 10 gives 11, and old pen 7 gives
    ''' 10.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        ' theRecs holds fids and theRecs1 holds record statuses; both are indexed in step with
        ' theObjs.
        Dim fid As Integer, theObjs() As GraphicsBlock = Nothing, theRecs() As Integer
        Dim theRecs1() As Integer
        Dim penvalue() As Integer = Nothing, penvalue1() As Integer = Nothing, penvalue2() As Integer = Nothing, penvalue3() As Integer = Nothing
        Dim CO1 As GraphicsBlock, CO2 As GraphicsBlock, CO3 As GraphicsBlock
        Dim theWallRec As GraphyRec
        theRecs1 = Nothing
        theRecs = Nothing : fid = 0
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i) : theWallRec = New GraphyRec()
            ' Fids with no centre object are skipped, so the snapshot arrays can be shorter than
            ' fids.
            CO1 = CadObj.GetObjValue(RealQCNO, fid, theWallRec)
            If CO1 Is Nothing Then Continue For
            If theObjs Is Nothing Then
                ReDim Preserve theObjs(0) : ReDim Preserve penvalue(0) : ReDim Preserve theRecs(0) : ReDim Preserve theRecs1(0)
            Else
                ReDim Preserve theObjs(theObjs.Length) : ReDim Preserve penvalue(penvalue.Length) : ReDim Preserve theRecs(theRecs.Length) : ReDim Preserve theRecs1(theRecs1.Length)
            End If
            theObjs(theObjs.Length - 1) = CO1
            If CO1.PenCode Mod 2 = 0 Then penvalue(penvalue.Length - 1) = 1 Else penvalue(penvalue.Length - 1) = 0
            theRecs(theRecs.Length - 1) = fid
            theRecs1(theRecs1.Length - 1) = theWallRec.status
            CO2 = CadObj.GetObjValue(RealQCNO1, fid)
            ' A missing side object takes its parity from the centre object.
            If CO2 Is Nothing Then CO2 = CO1
            If penvalue1 Is Nothing Then
                ReDim Preserve penvalue1(0)
            Else
                ReDim Preserve penvalue1(penvalue1.Length)
            End If
            If CO2.PenCode Mod 2 = 0 Then penvalue1(penvalue1.Length - 1) = 1 Else penvalue1(penvalue1.Length - 1) = 0
            CO3 = CadObj.GetObjValue(RealQCNO2, fid)
            If CO3 Is Nothing Then CO3 = CO1
            If penvalue2 Is Nothing Then
                ReDim Preserve penvalue2(0)
            Else
                ReDim Preserve penvalue2(penvalue2.Length)
            End If
            If CO3.PenCode Mod 2 = 0 Then penvalue2(penvalue2.Length - 1) = 1 Else penvalue2(penvalue2.Length - 1) = 0
            Dim CO4 As GraphicsBlock = CadObj.GetObjValue(RealQFCNO, fid)
            If CO4 Is Nothing Then CO4 = CO1
            If penvalue3 Is Nothing Then
                ReDim Preserve penvalue3(0)
            Else
                ReDim Preserve penvalue3(penvalue3.Length)
            End If
            If CO4.PenCode Mod 2 = 0 Then penvalue3(penvalue3.Length - 1) = 1 Else penvalue3(penvalue3.Length - 1) = 0
        Next
        ' All listed walls are deleted before any is redrawn, so the redraw trims only against
        ' walls outside the set.
        For i As Integer = 0 To fids.Length - 1
            DeleteWall(RealQCNO, fids(i))
        Next
        Dim e As Integer = DBOperationClass.GetLayPenCode(type)
        For i As Integer = 0 To theObjs.Length - 1
            Dim theObj As GraphicsBlock = theObjs(i)
            If TypeOf (theObj) Is PolyLineBlock Then
                Dim theObj1 As PolyLineBlock = CType(theObj, PolyLineBlock)
                Dim StartPt As PointDouble = theObj1.ps(0)
                Dim EndPt As PointDouble = theObj1.ps(1)
                DrawEidtWall(RealQCNO, theRecs(i), StartPt, EndPt, type, theRecs1(i), e + penvalue(i), e + penvalue1(i), e + penvalue2(i), e + penvalue3(i))
            Else
                Dim theObj2 As ArcBlock = CType(theObj, ArcBlock)
                Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(theObj2.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(theObj2.DblMbr)
                DrawEidtArcWall(RealQCNO, theRecs(i), OriginPt, Radius, 360 - theObj2.EndAng, 360 - theObj2.StartAng, type, theRecs1(i), e + penvalue(i), e + penvalue1(i), e + penvalue2(i), e + penvalue3(i))
            End If
            ' Doors, windows and girders are redrawn after each wall so that they follow its new
            ' geometry.
            ReCurWallCpt(RealQCNO, theObjs(i))
        Next
    End Sub
    ''' <summary>
    ''' Deletes every object on layer fno whose pen code is PenCode or PenCode+1, the even/odd pair
    ''' used for one layer type. Deletion goes through a new WallClass's Delete, so attached
    ''' components are removed too.
    ''' </summary>
    Private Sub ClearWallLayer(ByVal fno As Integer, ByVal PenCode As Integer)
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(fno, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        For i As Integer = 0 To fids.Length - 1
            Dim theObj As GraphicsBlock = CadObj.GetObjValue(fno, fids(i))
            If theObj Is Nothing Then Continue For
            If theObj.PenCode <> PenCode And theObj.PenCode <> PenCode + 1 Then Continue For
            Dim Wall As New WallClass()
            Wall.CadObj = CadObj
            Wall.Delete(fno, fids(i))
        Next
    End Sub
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        '各集合梁与墙体相关的构件不复制
        Dim Mfno As Integer = CadObj.GetRealFno(mPaperId, QCNO)
        ' The "0墙" type has its own copy path and never reaches CopyCom.
        If comptype = "0墙" Then CopyLQObj(CadObj, yPaperId, mPaperId, comptype) : Exit Sub
        Dim Mfno1 As Integer, Yfid() As Integer, PenValue() As Integer
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ClearWallLayer(Mfno, PenCode)
        ' CopyCom fills Yfid and PenValue as parallel arrays; PenValue(i) is later used as the
        ' wall type for every copy made for Yfid(i).
        Yfid = Nothing : PenValue = Nothing : CopyCom(yPaperId, mPaperId, comptype, Yfid, PenValue)
        InitLayer("墙" & ",栏板(杆)", mPaperId)
        Dim Yfno As Integer = 0 : Mfno1 = 0
        Yfno = CadObj.GetRealFno(yPaperId, QCNO)
        Mfno1 = CadObj.GetRealFno(mPaperId, QCNO)
        If Yfid Is Nothing Then Exit Sub
        For i As Integer = 0 To Yfid.Length - 1
            Dim Fids() As Integer = Nothing
            Fids = Nothing
            ' Source walls are selected by field 2 of the source layer matching Yfid(i).
            CadObj.GetFidsByField(Yfno, Fids, 2, Yfid(i))
            If Fids Is Nothing Then Continue For
            If Fids.Length = 0 Then Continue For
            For j As Integer = 0 To Fids.Length - 1
                Dim realfid As Integer = Fids(j), Obj1 As GraphicsBlock = Nothing
                Dim theRec As New GraphyRec()
                Obj1 = CadObj.GetObjValue(Yfno, realfid, theRec) : If Obj1 Is Nothing Then Continue For
                Dim penocode, penocode1, penocode2, penocode3 As Integer
                Dim theObj1, theObj2, theObj3 As GraphicsBlock
                ' A missing side object falls back to the layer pen code for comptype, not to the
                ' object's own pen code as in CopyWall.
                penocode = Obj1.PenCode : penocode1 = 0 : penocode2 = 0 : penocode3 = 0
                theObj1 = CadObj.GetObjValue(Yfno + 1, realfid)
                If Not theObj1 Is Nothing Then penocode1 = theObj1.PenCode Else penocode1 = PenCode
                theObj2 = CadObj.GetObjValue(Yfno + 2, realfid)
                If Not theObj2 Is Nothing Then penocode2 = theObj2.PenCode Else penocode2 = PenCode
                theObj3 = CadObj.GetObjValue(Yfno + 3, realfid)
                If Not theObj3 Is Nothing Then penocode3 = theObj3.PenCode Else penocode3 = PenCode
                If TypeOf (Obj1) Is PolyLineBlock Then
                    Dim Obj2 As PolyLineBlock = CType(Obj1, PolyLineBlock)
                    Dim StartPt As PointDouble = Obj2.ps(0)
                    Dim EndPt As PointDouble = Obj2.ps(1)
                    DrawCopyWall(Mfno1, realfid, StartPt, EndPt, _
                        PenValue(i), theRec.status, penocode, penocode1, penocode2, penocode3)
                Else
                    Dim Obj2 As ArcBlock = CType(Obj1, ArcBlock)
                    Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                    Dim Radius As Double = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                    DrawCopyArcWall(Mfno1, realfid, OriginPt, Radius, 360 - Obj2.EndAng, 360 - Obj2.StartAng, _
                     PenValue(i), theRec.status, penocode, penocode1, penocode2, penocode3)

                End If

            Next
        Next
        ' One repaint after all copies are drawn.
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copy path for "0墙". It clears the target layer's pen pair for that type, then copies every
    ''' source wall whose field 2 is 0 through a new WallClass. Each copy uses type 0 and the layer
    ''' pen code on all four layers.
    ''' </summary>
    Private Sub CopyLQObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, _
                ByVal mPaperId As Integer, ByVal classname As String)
        Dim Mfno As Integer, Mfno1 As Integer
        Mfno = CadObj.GetRealFno(mPaperId, QCNO) : Dim PenCode As Integer = DBOperationClass.GetLayPenCode("0墙")
        ClearWallLayer(Mfno, PenCode)
        InitLayer("墙" & ",栏板(杆)", mPaperId)
        Dim Yfno As Integer = 0
        Mfno1 = 0
        Yfno = CadObj.GetRealFno(yPaperId, QCNO)
        Mfno1 = CadObj.GetRealFno(mPaperId, QCNO)
        Dim ObjFid() As Integer = Nothing
        CadObj.GetFidsByField(Yfno, ObjFid, 2, 0)
        If ObjFid Is Nothing Then Exit Sub
        If ObjFid.Length = 0 Then Exit Sub
        For i As Integer = 0 To ObjFid.Length - 1
            Dim theRec As New GraphyRec()
            Dim ObjCloor As GraphicsBlock = CadObj.GetObjValue(Yfno, ObjFid(i), theRec)
            If ObjCloor Is Nothing Then Continue For
            Dim theWall As New WallClass : theWall.CadObj = CadObj
            If TypeOf (ObjCloor) Is PolyLineBlock Then
                Dim theObj1 As PolyLineBlock = CType(ObjCloor, PolyLineBlock)
                Dim StartPt As PointDouble = theObj1.ps(0)
                Dim EndPt As PointDouble = theObj1.ps(1)
                theWall.DrawCopyWall(Mfno1, ObjFid(i), StartPt, EndPt, 0, theRec.status, PenCode, PenCode, PenCode, PenCode)
            Else
                Dim theObj2 As ArcBlock = CType(ObjCloor, ArcBlock)
                Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(theObj2.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(theObj2.DblMbr)
                theWall.DrawCopyArcWall(Mfno1, ObjFid(i), OriginPt, Radius, 360 - theObj2.EndAng, 360 - theObj2.StartAng, 0, theRec.status, PenCode, PenCode, PenCode, PenCode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shifts an arc radius according to the alignment choice in AssistanForm.ComboParam. "居中"
    ''' leaves it unchanged; "靠左" adds half the wall thickness; "靠右" subtracts it. Any other text is
    ''' read as a number and added, and non-numeric text counts as 0. With thickness 240 and R 3000,
    ''' "靠左" gives 3120 and "50" gives 3050.
    ''' </summary>
    Public Sub GetRadiusByMLR(ByRef Radius As Double, ByVal type As Integer)
        Dim outply As Integer, inply As Integer, _strValue As String, ExtendError As Integer
        Select Case AssistanForm.ComboParam.Text
            Case "居中"
                Exit Sub
            Case "靠左"
                outply = CInt(DBOperationClass.GetWallPlyByType(type) / 2)
                Radius = Radius + outply
            Case "靠右"
                inply = CInt(DBOperationClass.GetWallPlyByType(type) / 2)
                Radius = Radius - inply
            Case Else
                _strValue = AssistanForm.ComboParam.Text
                If Not IsNumeric(_strValue) Then _strValue = "0"
                ' CInt rounds half to even, so "12.5" adds 12 and "12.6" adds 13.
                ExtendError = CInt(_strValue)
                Radius = Radius + ExtendError
        End Select
    End Sub
End Class
