' Builds, redraws, renames and copies wall-bound components, each drawn as three parts that share
' one fid: the base layer holds an axis line, axis arc or outline, the next layer holds an outline
' or fill, and the one after holds a text label. The class name of a component's type selects one
' of three kinds. Sills take six corner points from the host wall's thickness and the type's
' depth. Wall poles are rebuilt from their stored centre, rotation and angle. Every other class is
' drawn as a band around its axis. Lookups chain from a component to the opening that contains it,
' from a component or opening to its host wall, and from a wall to a girder under it; the point
' builders fill arrays that the Edit and Apend methods then write, all through the shared CadObj
' that the redraw entry points set first.
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.DBOperationClass

Partial Public Class QFGGirderClass
    Inherits BaseComponet

    ''' <summary>
    ''' Base layer numbers shared by all instances; the three consecutive values name the axis,
    ''' outline and label layers, and the constructor resolves each to its Real counterpart through
    ''' GetRealCNO. Many methods reach the second and third layers as fno + 1 and fno + 2, so the
    ''' resolved numbers must stay consecutive for a component's three parts to be found together.
    ''' </summary>
    Public Shared QFGLCNO As Integer = 308 '圈
    Public RealQFGLCNO As Integer
    Public Shared QFGLCNO1 As Integer = 309
    Public RealQFGLCNO1 As Integer
    Public Shared QFGLFCNO As Integer = 310 '圈反梁过梁文字
    Public RealQFGLFCNO As Integer
    ''' <summary>
    ''' Text height for the label that EditArcL writes; the constructor sets it to 120.
    ''' </summary>
    Public FontSize As Integer

    Public Sub New()
        RealQFGLCNO = GetRealCNO(QFGLCNO)
        RealQFGLCNO1 = GetRealCNO(QFGLCNO1)
        RealQFGLFCNO = GetRealCNO(QFGLFCNO)
        FontSize = 120
    End Sub

    ''' <summary>
    ''' Returns 0, 1 or 2 by comparing the vertical extent of the object at cfno/fid with a ceiling.
    ''' The ceiling is the bottom height of the object's host wall, lowered by the gap down to a
    ''' girder under that wall when that girder's top is below the wall bottom. The extent starts at
    ''' the object's bottom height and is DoorHeight tall, the first map value for pubid. 2 means
    ''' the bottom is at or above the ceiling, 1 means only the top passes it and 0 means it fits;
    ''' missing map data or no host wall also give 2.
    ''' </summary>
    Public Function IsRight(ByVal cfno As Integer, ByVal fid As Integer, ByVal pubid As Integer, ByVal floorHeigt As Integer) As Integer
        Dim res As Integer = 2
        '基础图元判断
        Dim curMinHeight As Integer = 0
        Dim curMaxHeight As Integer = 0
        Dim QFGHeight As Integer
        Dim DoorHeight As Integer
        Dim dyfno As Integer
        Dim dyfid As Integer
        Dim qfgpfno As Integer
        Dim qfgpfid As Integer
        Dim GirderHeight As Integer
        Dim QFGLabelHeight As Integer

        Dim lens() As Integer = Nothing
        GetMapInfoById(pubid, lens)
        If lens Is Nothing Then Return res
        DoorHeight = lens(0)

        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(cfno, fid, Rec)
        UpDownHeightClass.GetMCDUDHeight(CadObj, cfno, fid, floorHeigt, curMinHeight, curMaxHeight)

        ' The object's bottom height is saved here because the wall lookup below writes into the
        ' same two variables.
        QFGLabelHeight = curMinHeight
        QFGHeight = curMinHeight + DoorHeight

        If GetWallfid(cfno, fid, dyfno, dyfid) = False Then Return 2
        Dim DoorMinHeigt As Integer

        Dim wallrec As New GraphyRec
        Dim wallGb As GraphicsBlock = CadObj.GetObjValue(dyfno, dyfid, wallrec)

        UpDownHeightClass.GetWallUDHeight(CadObj, dyfno, dyfid, floorHeigt, curMinHeight, curMaxHeight)
        DoorMinHeigt = curMinHeight

        ' GetGirderPfid writes lfid only when it keeps a candidate and judges success by lfid
        ' being nonzero, so both outputs must start at 0.
        qfgpfno = 0
        qfgpfid = 0
        If GetGirderPfid(dyfno, dyfid, qfgpfno, qfgpfid) = False Then
            GirderHeight = 0
        Else
            Dim girdercalrec As New GraphyRec
            Dim girderGb As GraphicsBlock = CadObj.GetObjValue(qfgpfno, qfgpfid, girdercalrec)
            GirderHeight = GraphySizeClass.GetGirderHeightBytype(girdercalrec.type)
            Dim GirderMinHeight As Integer = 0
            Dim GirderMaxHeight As Integer = 0
            UpDownHeightClass.GetGirderUDHeight(CadObj, qfgpfno, qfgpfid, floorHeigt, GirderMinHeight, GirderMaxHeight)
            ' Only the gap between the girder top and the wall bottom is used; a girder reaching
            ' up to or past the wall bottom gives 0, so the ceiling is then the wall bottom
            ' itself.
            If GirderMaxHeight < DoorMinHeigt Then
                GirderHeight = DoorMinHeigt - GirderMaxHeight
            Else
                GirderHeight = 0
            End If
        End If

        ' Worked case: a wall bottom of 3000 and a girder top of 2800 make the ceiling 2800. An
        ' object from 2500 with DoorHeight 200 reaches 2700 and gives 0; from 2700 it reaches 2900
        ' and gives 1; from 2850 it gives 2.
        If QFGLabelHeight >= DoorMinHeigt - GirderHeight Then
            res = 2
        ElseIf QFGHeight > DoorMinHeigt - GirderHeight Then
            res = 1
        Else
            res = 0
        End If
        Return res

    End Function

    ''' <summary>
    ''' Searches the girder layer, within the wall's bounding rectangle, for a girder under the wall
    ''' at wfno/wfid and returns it through lfno/lfid. A line girder must be parallel to the wall;
    ''' an arc girder must be concentric with a close radius. A strong match ends the search at
    ''' once, while weaker overlaps are kept as candidates and the last one wins. Success is judged
    ''' by lfid being nonzero, so callers must pass 0.
    ''' </summary>
    Private Function GetGirderPfid(ByVal wfno As Integer, ByVal wfid As Integer, ByRef lfno As Integer, ByRef lfid As Integer) As Boolean
        Dim MRB As New MBRVar
        LayerObjectClass.GetWallMbrValue(CadObj, wfno, wfid, MRB)

        Dim qfglfids() As Integer
        Dim gbn As GraphicsBlock

        Dim AreaNum As Integer
        AreaNum = GetWallPlyByFid(wfno, wfid)
        gbn = CadObj.GetObjValue(wfno, wfid)
        If gbn Is Nothing Then
            Return False
        End If

        qfglfids = Nothing
        Dim FloorNum As Integer
        FloorNum = PaperClass.Getlayerfrom(CadObj.CurPaper)
        ' The girder layer is resolved on the paper that GetPaperId gives for the floor of the
        ' current paper.
        Dim PaperId As Integer = PaperClass.GetPaperId(2, FloorNum)
        Dim Girderno As Integer = GetRealCNO(PaperId, GirderClass.LCNO)
        CadObj.GetLayerObj(Girderno, MRB.XMin, MRB.YMin, MRB.XMax, MRB.YMax, qfglfids, True)
        If qfglfids Is Nothing Then Return False

        Dim i As Integer = 0
        Dim Lgb As GraphicsBlock
        Dim wps As PointDouble, wpe As PointDouble, lps As PointDouble, lpe As PointDouble
        Dim FarDis As Integer, CrossLen As Integer
        Dim Trgb As GraphicsBlock
        Dim MinCtpangle As Double, LineAngle As Double, CtpAngle1 As Double
        Dim lps1 As PointDouble, lps2 As PointDouble, lps3 As PointDouble, lps4 As PointDouble

        For i = 0 To qfglfids.Length - 1
            Lgb = CadObj.GetObjValue(Girderno, qfglfids(i))
            If TypeOf Lgb Is PolyLineBlock AndAlso TypeOf gbn Is PolyLineBlock Then
                wps = DirectCast(Lgb, PolyLineBlock).ps(0)
                wpe = DirectCast(Lgb, PolyLineBlock).ps(1)
                lps = DirectCast(gbn, PolyLineBlock).ps(0)
                lpe = DirectCast(gbn, PolyLineBlock).ps(1)
                If IsParallel(wps, wpe, lps, lpe) Then
                    ' FarDis is the distance from the wall's start point to the girder line. A
                    ' parallel girder farther than half the wall thickness ends the whole search
                    ' with False rather than moving to the next object; with a 240 wall the limit
                    ' is 120.
                    FarDis = CInt(GetPtToLine(wps, wpe, lps))
                    If FarDis > CInt(AreaNum / 2) Then
                        Return False
                    End If
                    ' The wall is moved by FarDis onto the girder line so that GetCrossPartLen
                    ' measures overlap along a shared line. For a 3000-long wall, an overlap of
                    ' 1500 or more is accepted immediately, and a smaller nonzero overlap is kept
                    ' only as a candidate.
                    Trgb = LayerObjectClass.GetMoveObj(gbn, FarDis, wps)
                    CrossLen = LayerObjectClass.GetCrossPartLen(Trgb, Lgb)
                    If CrossLen <> 0 Then
                        If CrossLen >= gbn.CalcLen / 2 Then
                            lfno = Girderno
                            lfid = qfglfids(i)
                            Return True
                        End If
                        lfno = Girderno : lfid = qfglfids(i)
                    End If
                End If
            ElseIf TypeOf Lgb Is ArcBlock AndAlso TypeOf gbn Is ArcBlock Then
                Dim R1 As Double = GetRadiusByMbr(CType(Lgb, ArcBlock).DblMbr)
                Dim R2 As Double = GetRadiusByMbr(CType(gbn, ArcBlock).DblMbr)
                ' Two arcs count as the same run when their radii agree within half the wall
                ' thickness and their centres within 0.1.
                If Math.Abs(R1 - R2) < AreaNum / 2 AndAlso CalcDistance(GetOriginPtByMbr(Lgb.DblMbr), GetOriginPtByMbr(gbn.DblMbr)) < 0.1 Then
                    GetBegEndPt(Lgb, lps1, lps2)
                    GetBegEndPt(gbn, lps3, lps4)
                    Dim ptn As PointDouble = GetOriginPtByMbr(Lgb.DblMbr)
                    ' MinCtpangle is the girder arc's own sweep seen from its centre. If the angle
                    ' from the girder's start to either wall end is smaller, that wall end lies
                    ' inside the sweep and the match is taken.
                    MinCtpangle = GetConnerAngle(lps1, lps2, ptn)
                    LineAngle = GetConnerAngle(lps1, lps3, ptn)
                    CtpAngle1 = GetConnerAngle(lps1, lps4, ptn)
                    If MinCtpangle > LineAngle OrElse MinCtpangle > CtpAngle1 Then
                        lfno = Girderno : lfid = qfglfids(i)
                        Return True
                    End If
                    lfno = Girderno : lfid = qfglfids(i)
                End If
            End If
        Next
        If lfid <> 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Removes the component's three parts, which share fid across fno, fno + 1 and fno + 2.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function

    ''' <summary>
    ''' Width for drawing a new component: graph types 121, 53 and 122 take the girder width for
    ''' pubid, and any other type takes the host wall's thickness, with a zero thickness reported as
    ''' -1.
    ''' </summary>
    Public Function GetFLWidth(ByVal pubid As Integer, ByVal Graphytype As Integer, ByVal wfno As Integer, ByVal wfid As Integer) As Integer
        Select Case Graphytype
            Case 121, 53, 122
                Return GraphySizeClass.GetGirderWidth(pubid, Graphytype)
        End Select

        Dim wallWidth As Integer = GetWallPlyByFid(wfno, wfid)
        If wallWidth = 0 Then Return -1
        Return wallWidth
    End Function

    ''' <summary>
    ''' Width of an existing component, read from the QFG width table by the pubid of its stored
    ''' type; graph type 19 returns -1, which ReDraw treats as a skip.
    ''' </summary>
    Public Function GetFLWidth(ByVal fno As Integer, ByVal fid As Integer, ByVal graphytype As Integer) As Integer
        If graphytype = 19 Then Return -1
        Dim typePubId As Integer
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        typePubId = GetPubId(rec.type)
        Return GraphySizeClass.GetQFGWidth(typePubId, graphytype)
    End Function

    ''' <summary>
    ''' Width for a line component drawn from pt1 to pt2: the girder width for graph types 121, 53
    ''' and 122, otherwise the thickness of the first wall line in the area that IsLineAtLine places
    ''' on the drawn line. With no wall objects in the area it returns 0. When no wall matches, the
    ''' function reaches End Function without a Return, which in Visual Basic also yields 0.
    ''' </summary>
    Public Function GetDrawFlWidth(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pubid As Integer, ByVal graphytype As Integer) As Integer

        Select Case graphytype
            Case 121, 53, 122
                Return GraphySizeClass.GetGirderWidth(pubid, graphytype)
        End Select


        Dim mbr As New MBRVar
        Call LayerObjectClass.GetMbrValue(pt1, pt2, mbr)

        Dim wallno As Integer = CadObj.GetRealFno(WallClass.QCNO)
        Dim lens() As Integer = Nothing

        ' Walls are looked up on the wall layer that GetRealFno resolves, within the bounding
        ' rectangle of the two points.
        CadObj.GetLayerObj(wallno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, lens, True)
        If lens Is Nothing Then Return 0
        Dim k As Integer
        For k = 0 To lens.Length - 1
            Dim Rec As New GraphyRec
            Dim gb As GraphicsBlock = CadObj.GetObjValue(wallno, lens(k), Rec)
            If TypeOf gb Is PolyLineBlock Then
                Dim linpt As PointDouble = Nothing
                Dim linpt1 As PointDouble = Nothing

                gb.GetBegEndPoint(linpt, linpt1)
                If ComponentMath.IsLineAtLine(linpt, linpt1, pt1, pt2) Then
                    Return GetWallPlyByType(Rec.type)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Arc counterpart of the line overload: the bounding rectangle comes from the arc, only wall
    ''' arcs are tested, and IsArcAtArc decides the match; the same 0 results apply when nothing is
    ''' found.
    ''' </summary>
    Public Function GetDrawFlWidth(ByVal Orig As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal pubid As Integer, ByVal graphytype As Integer) As Integer

        Select Case graphytype
            Case 121, 53, 122
                Return GraphySizeClass.GetGirderWidth(pubid, graphytype)
        End Select

        Dim mbr As New MBRVar
        Call LayerObjectClass.GetMbrValue(Orig, r, sAng, eAng, mbr)

        Dim wallno As Integer = CadObj.GetRealFno(WallClass.QCNO)
        Dim lens() As Integer = Nothing

        CadObj.GetLayerObj(wallno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, lens, True)
        If lens Is Nothing Then Return 0
        Dim k As Integer
        For k = 0 To lens.Length - 1
            Dim Rec As New GraphyRec
            Dim gb As GraphicsBlock = CadObj.GetObjValue(wallno, lens(k), Rec)
            If TypeOf gb Is ArcBlock Then
                Dim rOrigin As PointDouble = GetOriginPtByMbr(gb.DblMbr)
                Dim rRadius As Double = GetRadiusByMbr(gb.DblMbr)

                Dim rEAng, rSAng As Double
                ' Stored arc angles are subtracted from 360 and swapped, start with end, wherever
                ' this class hands a stored arc to the geometry helpers; a stored arc from 30 to
                ' 90 becomes 270 to 330.
                rEAng = 360 - CType(gb, ArcBlock).EndAng
                rSAng = 360 - CType(gb, ArcBlock).StartAng
                If ComponentMath.IsArcAtArc(Orig, r, sAng, eAng, rOrigin, rRadius, rEAng, rSAng) Then
                    Return GetWallPlyByType(Rec.type)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Rewrites an existing line band in place. ps1 holds the axis ends and ps2 the outline path,
    ''' which needs at least three points because the label offset is the distance from ps2(1) to
    ''' ps2(2), the band's width. The code returned by EditLayParam goes into rec.status, which all
    ''' three parts share.
    ''' </summary>
    Public Sub EditL(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim paramstr As Integer
        paramstr = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim rec As New GraphyRec
        ' The caption is regenerated from type, so a changed type also relabels the component.
        rec.fid = fid : rec.type = type : rec.caption = GetNameByType(type) : rec.status = paramstr
        EditLine(fno, rec, CadObj, ps1(0), ps1(1))
        EditLines(fno + 1, rec, CadObj, ps2)
        EditLineFont(fno + 2, rec, CadObj, ps1(0), ps1(1), CInt(CalcDistance(ps2(1), ps2(2))))

    End Sub

    ''' <summary>
    ''' Arc counterpart of EditL, with Ply as the half width. The outline union holds two arcs at
    ''' Radius - Ply and Radius + Ply, closed by two radial lines through their ends; for Radius
    ''' 2000 and Ply 120 the arcs lie at 1880 and 2120. CalcArcLabPos places the label with offset
    ''' 200 + Ply, and the label is written as a text object of FontSize.
    ''' </summary>
    Public Sub EditArcL(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim paramstr As Integer
        paramstr = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim QFGUline() As PolyLineBlock
        Dim rec As New GraphyRec
        Dim font As TextObjectBlock
        rec.fid = fid : rec.type = type : rec.caption = GetNameByType(type) : rec.status = paramstr
        EditArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle)

        ' GetArcTowPs gives the two end points of an arc at a given radius; pairing the inner ends
        ' with the outer ends yields the two radial closing lines.
        ReDim QFGUline(1)
        Dim ldps() As PointDouble = Nothing
        Dim rdps() As PointDouble = Nothing
        GetArcTowPs(Originpt, Radius - Ply, startAngle, EndAngle, ldps)
        GetArcTowPs(Originpt, Radius + Ply, startAngle, EndAngle, rdps)
        QFGUline(0) = LineObj(ldps(0), rdps(0))
        QFGUline(1) = LineObj(ldps(1), rdps(1))
        Dim QFGUarc(1) As ArcBlock
        QFGUarc(0) = ArcObj(Originpt, Radius - Ply, startAngle, EndAngle)
        QFGUarc(1) = ArcObj(Originpt, Radius + Ply, startAngle, EndAngle)
        EditUnion(fno + 1, rec, CadObj, QFGUline, QFGUarc)
        font = New TextObjectBlock
        font.TextStr = rec.caption
        font.TextSize = FontSize
        CalcArcLabPos(font, Originpt, Radius, startAngle, EndAngle, FontSize, 200 + Ply)
        CadObj.EditObject(fno + 2, rec.fid, CType(font, GraphicsBlock), rec)

    End Sub

    '得到圈构件所在的墙构件id
    Public Function GetWallfid(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean
        ' Returns the first wall that WallContainGL says contains the component. The search runs
        ' on the wall layer that Swalefno derives from fno and covers only the component's
        ' bounding rectangle; missing objects are skipped.
        Dim gbn As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If gbn Is Nothing Then Return False
        Dim MRB As New MBRVar
        LayerObjectClass.GetMbrValue(gbn, MRB)
        Dim qfglfids() As Integer
        Dim Wgb As GraphicsBlock

        Dim sWallNo As Integer
        sWallNo = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        qfglfids = Nothing
        CadObj.GetLayerObj(sWallNo, MRB.XMin, MRB.YMin, MRB.XMax, MRB.YMax, qfglfids, True)
        If qfglfids Is Nothing Then Return False

        Dim i As Integer
        Wgb = Nothing
        For i = 0 To qfglfids.Length - 1
            Wgb = CadObj.GetObjValue(sWallNo, qfglfids(i))
            If Wgb Is Nothing Then Continue For
            If Not LayerObjectClass.WallContainGL(Wgb, gbn) Then Continue For
            wfno = sWallNo : wfid = qfglfids(i)
            Return True
        Next
        Return False
    End Function

    '得到圈构件相对应的门窗洞构件id
    Public Function GetDoorPfid(ByVal fno As Integer, ByVal fid As Integer, ByRef cfno As Integer, ByRef cfid As Integer) As Boolean
        ' Picks, among the openings that MCDContainQFG says contain the component, the one with
        ' the longest overlap by GetCrossPartLen. Ties keep the first, and a zero overlap never
        ' wins. Success is judged by cfid being nonzero, so callers must pass 0.
        Dim gbn As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If gbn Is Nothing Then Return False
        Dim MRB As New MBRVar
        LayerObjectClass.GetMbrValue(gbn, MRB)

        Dim qfglfids() As Integer
        '在门窗洞图层上获取门窗洞图元
        qfglfids = Nothing
        Dim weaveNo As Integer
        weaveNo = LayerObjectClass.Swalefno(fno, DoorClass.MCNO)
        CadObj.GetLayerObj(weaveNo, MRB.XMin, MRB.YMin, MRB.XMax, MRB.YMax, qfglfids, True)
        If qfglfids Is Nothing Then Return False

        Dim i As Integer
        Dim Dgb As GraphicsBlock
        Dim CrossLen, MaxLen As Double
        MaxLen = 0
        For i = 0 To qfglfids.Length - 1
            Dgb = CadObj.GetObjValue(weaveNo, qfglfids(i))
            If LayerObjectClass.MCDContainQFG(Dgb, gbn) Then
                CrossLen = LayerObjectClass.GetCrossPartLen(Dgb, gbn)
                If CrossLen > MaxLen Then
                    cfno = weaveNo : cfid = qfglfids(i)
                    MaxLen = CrossLen
                End If
            End If
        Next
        If cfid = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns a direction angle or a sentinel. It gives 0 when the base object or the host wall is
    ''' missing, and -1 when the outline part is missing or when the component or its wall is not a
    ''' line. Otherwise a reference point of the outline is projected onto the wall axis. When that
    ''' point lies half a wall thickness from the axis (within 1), the angle runs from the foot to
    ''' the point; otherwise it runs from the point to the foot.
    ''' </summary>
    Public Function GetCTdirection(ByVal fno As Integer, ByVal fid As Integer) As Double
        Dim CgBlock1 As GraphicsBlock
        Dim CgBlock2 As GraphicsBlock
        Dim lineCTgb As GraphicsBlock

        CgBlock1 = CadObj.GetObjValue(fno, fid)
        If CgBlock1 Is Nothing Then Return 0
        CgBlock2 = CadObj.GetObjValue(fno + 1, fid)
        If CgBlock2 Is Nothing Then Return -1

        Dim Mfid As Integer
        Dim Mfno As Integer
        If Not GetWallfid(fno, fid, Mfno, Mfid) Then Return 0
        If Mfno = 0 Then Return 0

        Dim WallRec As New GraphyRec
        lineCTgb = CadObj.GetObjValue(Mfno, Mfid, WallRec)

        If TypeOf CgBlock1 Is PolyLineBlock Then
            Dim wallps As PointDouble
            Dim wallpe As PointDouble
            Dim CTpstart As PointDouble
            Dim ctlineps As PointDouble
            Dim calDis As Double
            Dim wallWidth As Integer
            If TypeOf lineCTgb Is PolyLineBlock Then
                lineCTgb.GetBegEndPoint(wallps, wallpe)
                If TypeOf CgBlock2 Is PolyLineBlock Then
                    CTpstart = CType(CgBlock2, PolyLineBlock).ps(0)
                Else
                    ' For a union outline the reference is the start of its second member, which
                    ' in the order ApendCT and EditCT use is ps(4), the far-side corner. A ring
                    ' outline starts at ps(2) instead.
                    Dim ubCTgb As GraphicsBlock = CType(CType(CgBlock2, UnionBlock).data(1), GraphicsBlock)
                    ubCTgb.GetBegEndPoint(CTpstart, Nothing)
                End If
                calDis = 0
                ctlineps = NormalLineInterSect(CTpstart, wallps, wallpe)
                calDis = CalcDistance(CTpstart, ctlineps)
                wallWidth = GetWallPlyByType(WallRec.type)
                ' With a 240 wall, a reference point 120.4 from the axis counts as half a
                ' thickness away, and one 150 away does not.
                If Math.Abs(calDis - wallWidth / 2) < 1 Then
                    Return GetLineAngle(ctlineps, CTpstart)
                Else
                    Return GetLineAngle(CTpstart, ctlineps)
                End If
            Else
                Return -1
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Depth for a sill given its own fid. Graph type 100 uses the thickness of the wall reached
    ''' through the opening that contains the sill; any other type uses the first map value for its
    ''' pubid. Any failed lookup gives 0.
    ''' </summary>
    Private Function GetCTWidthByfnofid1(ByVal ctfno As Integer, ByVal ctfid As Integer) As Integer
        Dim TypeID As Integer
        Dim Drec As New GraphyRec
        Dim MKfid As Integer
        Dim MKfno As Integer
        Dim MFid As Integer
        Dim MFno As Integer
        Dim GraphyType As Integer
        Dim FWidth As Integer
        If Not CadObj.GetRecByfid(ctfno, ctfid, Drec) Then
            Return 0
        End If
        GraphyType = GetGraphytypeByType(Drec.type)
        If GraphyType = 100 Then
            If GetDoorPfid(ctfno, ctfid, MKfno, MKfid) = False Then Return 0
            If GetWallfid(MKfno, MKfid, MFno, MFid) = False Then Return 0
            FWidth = GetWallPlyByFid(MFno, MFid)
            If FWidth = -1 Then Return 0
            Return FWidth
        End If

        TypeID = GetPubId(Drec.type)
        Dim lens() As Integer = Nothing
        GetMapInfoById(TypeID, lens)
        If lens Is Nothing OrElse lens.Length = 0 Then Return 0
        Return lens(0)
    End Function

    ''' <summary>
    ''' Same depth rule with the wall already known: graph type 100 takes the wall thickness,
    ''' turning -1 into 0, and other types take the first map value for the pubid of type.
    ''' </summary>
    Private Function GetCTWidthByWallfnofid(ByVal wfno As Integer, ByVal wfid As Integer, ByVal type As Integer) As Integer
        Dim GraphyType As Integer
        Dim FWidth As Integer

        GraphyType = GetGraphytypeByType(type)
        If GraphyType = 100 Then
            FWidth = GetWallPlyByFid(wfno, wfid)
            If FWidth = -1 Then Return 0
            Return FWidth
        End If

        Dim TypeID As Integer = GetPubId(type)
        Dim lens() As Integer = Nothing
        GetMapInfoById(TypeID, lens)
        If lens Is Nothing OrElse lens.Length = 0 Then Return 0
        Return lens(0)
    End Function

    ''' <summary>
    ''' Rebuilds the six points of an existing line sill. ps(0) and ps(1) are the axis ends, ps(2)
    ''' and ps(3) lie half a wall thickness to one side, and ps(4) and ps(5) lie CTLeftLen to the
    ''' other. CTLeftLen is half the wall for graph type 100; otherwise it is the type's first map
    ''' value minus half the wall, so the depth from ps(2) to ps(4) equals that map value. A 240
    ''' wall and a value of 300 give 120 and 180.
    ''' </summary>
    Private Function GetRedrawCTps(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble) As Boolean
        Dim MKfid As Integer
        Dim MKfno As Integer
        Dim sdWallLen As Integer
        Dim Gb As GraphicsBlock
        Dim dyPs As PointDouble
        Dim dyPe As PointDouble
        Dim LineLen As Integer
        Dim wallplyid As Integer
        Dim CTLeftLen As Integer
        Dim T As Double
        Dim dyfid As Integer
        Dim dyfno As Integer
        Dim GraphyType As Integer

        Dim Drec As New GraphyRec
        If Not CadObj.GetRecByfid(fno, fid, Drec) Then Return False

        Dim lens() As Integer = Nothing
        GetMapInfoById(GetPubId(Drec.type), lens)

        If lens Is Nothing OrElse lens.Length = 0 Then Return False
        If GetDoorPfid(fno, fid, MKfno, MKfid) = False Then Return False
        If GetWallfid(MKfno, MKfid, dyfno, dyfid) = False Then Return False
        wallplyid = GetWallPlyByFid(dyfno, dyfid)
        If wallplyid = -1 Then Return False
        ' CInt rounds halves to even, so a 245 wall gives 122 here, and a 235 wall gives 118.
        sdWallLen = CInt(wallplyid / 2)
        If wallplyid = -1 Then Return False
        GraphyType = GetGraphytypeByType(Drec.type)
        CTLeftLen = 0
        If GraphyType = 100 Then
            CTLeftLen = sdWallLen
        Else
            CTLeftLen = lens(0) - sdWallLen
        End If
        Gb = CadObj.GetObjValue(fno, fid)
        If Gb Is Nothing Then Return False
        dyPs = CType(Gb, PolyLineBlock).ps(0)
        dyPe = CType(Gb, PolyLineBlock).ps(1)
        LineLen = CInt(CalcDistance(dyPs, dyPe))

        Dim num As Integer
        ReDim ps(5)

        ' A positive direction from GetCTdirection lets the points be pushed straight off the
        ' stored axis. Otherwise, including the 0 and -1 sentinels, the rectangle is laid along +X
        ' from dyPs with the wall half below and the rest above, then rotated about dyPs by
        ' GetLineAngle(dyPe, dyPs).
        T = GetCTdirection(fno, fid)
        If T > 0 Then                '倾斜角度大于0时
            ps(0) = dyPs
            ps(1) = dyPe
            ps(2) = GetExtendPt(ps(0), T + 180, sdWallLen)
            ps(3) = GetExtendPt(ps(1), T + 180, sdWallLen)
            ps(4) = GetExtendPt(ps(0), T, CTLeftLen)
            ps(5) = GetExtendPt(ps(1), T, CTLeftLen)
        Else
            ps(0).X = dyPs.X + LineLen
            ps(0).Y = dyPs.Y
            ps(1) = dyPs
            ps(2).X = ps(0).X
            ps(2).Y = ps(0).Y - sdWallLen
            ps(3).X = ps(1).X
            ps(3).Y = ps(2).Y
            ps(4).X = ps(0).X
            ps(4).Y = ps(0).Y + CTLeftLen
            ps(5).X = ps(1).X
            ps(5).Y = ps(0).Y + CTLeftLen
            Dim T1 As Double
            T1 = GetLineAngle(dyPe, dyPs)
            For num = 0 To ps.Length - 1
                RotatePoint(ps(num), T1, dyPs)
            Next
        End If
        Return True

    End Function

    ''' <summary>
    ''' Arc counterpart of GetRedrawCTps, with the same depths measured radially over the converted
    ''' angle range. ps(0) and ps(1) are the ends of the stored arc, ps(2) and ps(3) the ends at
    ''' Radius minus half the wall, and ps(4) and ps(5) the ends at Radius plus CTLeftLen.
    ''' </summary>
    Private Function GetRedrawArcCTps(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble) As Boolean
        Dim MKfid As Integer
        Dim MKfno As Integer
        Dim sdWallLen As Integer
        Dim Gb As GraphicsBlock
        Dim ArcDyps() As PointDouble
        Dim wallplyid As Integer
        Dim CTLeftLen As Integer
        Dim dyfid As Integer
        Dim dyfno As Integer
        Dim OriginPt As PointDouble
        Dim Radius As Double, EdAngle As Double, StartAngle As Double
        Dim GraphyType As Integer

        Dim Drec As New GraphyRec
        If Not CadObj.GetRecByfid(fno, fid, Drec) Then
            Return False
        End If
        Dim lens() As Integer = Nothing
        GetMapInfoById(GetPubId(Drec.type), lens)
        If lens Is Nothing OrElse lens.Length = 0 Then Return False

        Gb = CadObj.GetObjValue(fno, fid)
        OriginPt = GetOriginPtByMbr(CType(Gb, ArcBlock).DblMbr)
        Radius = GetRadiusByMbr(CType(Gb, ArcBlock).DblMbr)
        EdAngle = 360 - DirectCast(Gb, ArcBlock).EndAng
        StartAngle = 360 - DirectCast(Gb, ArcBlock).StartAng
        If GetDoorPfid(fno, fid, MKfno, MKfid) = False Then Return False
        If GetWallfid(MKfno, MKfid, dyfno, dyfid) = False Then Return False
        wallplyid = GetWallPlyByFid(dyfno, dyfid)
        If wallplyid = -1 Then Return False
        sdWallLen = CInt(wallplyid / 2)
        If wallplyid = -1 Then Return False
        GraphyType = GetGraphytypeByType(Drec.type)
        CTLeftLen = 0
        If GraphyType = 100 Then
            CTLeftLen = sdWallLen
        Else
            CTLeftLen = lens(0) - sdWallLen
        End If
        ReDim ArcDyps(1)
        ReDim ps(5)

        GetArcTowPs(OriginPt, Radius, EdAngle, StartAngle, ArcDyps)
        ps(0) = ArcDyps(0)
        ps(1) = ArcDyps(1)

        GetArcTowPs(OriginPt, Radius - sdWallLen, EdAngle, StartAngle, ArcDyps)
        ps(2) = ArcDyps(0)
        ps(3) = ArcDyps(1)

        GetArcTowPs(OriginPt, Radius + CTLeftLen, EdAngle, StartAngle, ArcDyps)
        ps(4) = ArcDyps(0)
        ps(5) = ArcDyps(1)
        Return True
    End Function

    ''' <summary>
    ''' Rewrites a line sill from six points: the axis on fno, the outline on fno + 1 in whichever
    ''' form it already has, and the label on fno + 2. The type comes from the base record and the
    ''' caption from the label's record, so the label text survives while status gets the fresh
    ''' layout code. Fewer than six points leave everything unchanged.
    ''' </summary>
    Public Sub EditCT(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble)
        If ps Is Nothing Then Return
        If ps.Length < 6 Then Return

        Dim paramstr As Integer
        paramstr = LayParamClass.EditLayParam(CadObj, fno, fid)

        Dim girderHeightLen As Integer
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim rec1 As New GraphyRec
        CadObj.GetRecByfid(fno + 2, fid, rec1)

        rec.fid = fid
        rec.type = rec.type
        rec.caption = rec1.caption
        rec.status = paramstr
        EditLine(fno, rec, CadObj, ps(0), ps(1))
        Dim Gb As GraphicsBlock = CadObj.GetObjValue(fno + 1, rec.fid)
        girderHeightLen = 0
        If TypeOf Gb Is PolyLineBlock Then
            ' A ring outline is written as the closed five-point path ps(2), ps(3), ps(5), ps(4),
            ' ps(2); its side from ps(3) to ps(5) is the sill depth.
            Dim qfglineps(4) As PointDouble
            qfglineps(0) = ps(2)
            qfglineps(1) = ps(3)
            qfglineps(2) = ps(5)
            qfglineps(3) = ps(4)
            qfglineps(4) = ps(2)
            EditLines(fno + 1, rec, CadObj, qfglineps)
            girderHeightLen = CInt(CalcDistance(qfglineps(1), qfglineps(2)))
        Else
            ' A union outline is rewritten as four separate lines, the long sides first and then
            ' the two ends, in the order ApendCT creates them.
            Dim lineGbs(3) As PolyLineBlock

            lineGbs(0) = LineObj(ps(2), ps(3))
            lineGbs(1) = LineObj(ps(4), ps(5))
            lineGbs(2) = LineObj(ps(2), ps(4))
            lineGbs(3) = LineObj(ps(3), ps(5))
            EditUnion(fno + 1, rec, CadObj, lineGbs, Nothing)
            girderHeightLen = CInt(CalcDistance(ps(2), ps(4)))
        End If
        ' The label offset is half the depth: sides of 120 and 180 give a depth of 300 and an
        ' offset of 150.
        EditLineFont(fno + 2, rec, CadObj, ps(0), ps(1), CInt(girderHeightLen / 2))
    End Sub

    ''' <summary>
    ''' Rewrites an arc sill in place from six points, keeping the stored centre, radius and
    ''' converted angles. The union gets arcs at the distances of ps(0), ps(2) and ps(4) from the
    ''' centre, plus the radial lines ps(2)-ps(4) and ps(3)-ps(5). The axis arc and the label are
    ''' then rewritten at the stored radius, and type, fid and caption are kept from the base
    ''' record.
    ''' </summary>
    Public Sub EditArcCT(ByVal fno As Integer, ByVal fid As Integer, ByVal ps() As PointDouble)
        If ps Is Nothing Then Return
        If ps.Length < 6 Then Return
        Dim paramstr As Integer
        Dim rec As New GraphyRec
        Dim Gb As GraphicsBlock
        Dim linkGbs() As ArcBlock
        Dim lineGbs() As PolyLineBlock
        Dim OriginPt As PointDouble
        Dim Radius As Double, StartAngle As Double, EndAngle As Double
        Dim TmpRadius As Double
        paramstr = LayParamClass.EditLayParam(CadObj, fno, fid)

        CadObj.GetRecByfid(fno, fid, rec)
        rec.status = paramstr

        Gb = CadObj.GetObjValue(fno, fid)
        If Gb Is Nothing Then Return
        OriginPt = GetOriginPtByMbr(CType(Gb, ArcBlock).DblMbr)
        Radius = GetRadiusByMbr(CType(Gb, ArcBlock).DblMbr)
        EndAngle = 360 - DirectCast(Gb, ArcBlock).EndAng
        StartAngle = 360 - DirectCast(Gb, ArcBlock).StartAng
        ReDim linkGbs(2)
        TmpRadius = 0

        '矩形阁栏内圆弧
        TmpRadius = CalcDistance(OriginPt, ps(0))
        linkGbs(0) = ArcObj(OriginPt, TmpRadius, EndAngle, StartAngle)
        TmpRadius = CalcDistance(OriginPt, ps(2))
        linkGbs(1) = ArcObj(OriginPt, TmpRadius, EndAngle, StartAngle)

        '矩形阁栏外圆弧 
        TmpRadius = CalcDistance(OriginPt, ps(4))
        linkGbs(2) = ArcObj(OriginPt, TmpRadius, EndAngle, StartAngle)

        '矩形阁栏两条线
        ReDim lineGbs(1)
        lineGbs(0) = LineObj(ps(2), ps(4))
        lineGbs(1) = LineObj(ps(3), ps(5))

        EditUnion(fno + 1, rec, CadObj, lineGbs, linkGbs)
        EditArc(fno, rec, CadObj, OriginPt, Radius, EndAngle, StartAngle)

        TmpRadius = CalcDistance(OriginPt, ps(0))
        EditArcFont(fno + 2, rec, CadObj, OriginPt, Radius, EndAngle, StartAngle)

    End Sub

    ''' <summary>
    ''' Rewrites an arc sill from explicit geometry. Because the record is rebuilt from type, the
    ''' caption follows that type. The label is placed at the distance of ps(0) from the centre
    ''' rather than at Radius.
    ''' </summary>
    Public Sub EditArcCT(ByVal Originpt As PointDouble, ByVal Radius As Double, ByVal startAngle As Double, ByVal EndAngle As Double, ByVal ps() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If ps Is Nothing Then Return
        If ps.Length < 6 Then Return
        Dim paramstr As Integer

        paramstr = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec As New GraphyRec
        rec.fid = fid : rec.type = type : rec.caption = GetNameByType(type) : rec.status = paramstr

        Dim linkGbs(2) As ArcBlock
        Dim lineGbs(1) As PolyLineBlock

        Dim TmpRadius As Double = 0
        '矩形阁栏内圆弧
        TmpRadius = CalcDistance(Originpt, ps(0))
        linkGbs(0) = ArcObj(Originpt, TmpRadius, startAngle, EndAngle)
        TmpRadius = CalcDistance(Originpt, ps(2))
        linkGbs(1) = ArcObj(Originpt, TmpRadius, startAngle, EndAngle)
        '矩形阁栏外圆弧 
        TmpRadius = CalcDistance(Originpt, ps(4))
        linkGbs(2) = ArcObj(Originpt, TmpRadius, startAngle, EndAngle)
        '矩形阁栏两条线
        lineGbs(0) = LineObj(ps(2), ps(4))
        lineGbs(1) = LineObj(ps(3), ps(5))

        EditUnion(fno + 1, rec, CadObj, lineGbs, linkGbs)
        EditArc(fno, rec, CadObj, Originpt, Radius, startAngle, EndAngle)

        TmpRadius = CalcDistance(Originpt, ps(0))
        EditArcFont(fno + 2, rec, CadObj, Originpt, TmpRadius, startAngle, EndAngle)
    End Sub

    ''' <summary>
    ''' Rebuilds every wall pole of the types mapped to pubid, each under its existing fid;
    ''' GetTypebyPubId yields paired arrays, Gs(j) resolving the layer and Ls(j) giving the type.
    ''' For each pole, the stored centre, rotation and angle are read and new geometry is computed.
    ''' Only then are the old three parts deleted and re-added, keeping their old pen, pattern and
    ''' font codes.
    ''' </summary>
    Public Sub ReDrawWallPole(ByVal InputCadObj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = InputCadObj
        Dim Gs() As Integer = Nothing
        Dim Lfid() As Integer
        Dim Ls() As Integer = Nothing
        GetTypebyPubId(pubid, Gs, Ls)
        If Ls Is Nothing Then Return

        Lfid = Nothing

        Dim j As Integer
        For j = 0 To Ls.Length - 1
            Dim realno As Integer
            realno = GetRealCNO(Gs(j), QFGLCNO)
            GetFidsByType(realno, CadObj, Ls(j), Lfid)
            If Lfid IsNot Nothing AndAlso Lfid.Length <> 0 Then
                Dim caption As String = GetNameByType(Ls(j))
                Dim i As Integer
                For i = 0 To Lfid.Length - 1
                    Dim gb As GraphicsBlock = CadObj.GetObjValue(realno, Lfid(i))
                    If gb Is Nothing Then Continue For

                    Dim centerPt As PointDouble = Nothing
                    Dim rotate As Double = 0
                    Dim jxAngle As Double = 0
                    If Not LayParamClass.GetPoleParam(CadObj, realno, Lfid(i), centerPt.X, centerPt.Y, rotate, jxAngle) Then Continue For

                    Dim paramstr As Integer = LayParamClass.EditPoleParam(CadObj, realno, Lfid(i), centerPt.X, centerPt.Y, rotate, jxAngle)
                    Dim rec As New GraphyRec
                    rec.fid = Lfid(i) : rec.type = Ls(j) : rec.caption = caption : rec.status = paramstr

                    Dim poleGb As GraphicsBlock = CadObj.GetObjValue(realno, rec.fid)
                    Dim fillGb As GraphicsBlock = CadObj.GetObjValue(realno + 1, rec.fid)
                    Dim fontGb As GraphicsBlock = CadObj.GetObjValue(realno + 2, rec.fid)
                    Dim poleps() As PointDouble = Nothing
                    Dim Lens() As Integer = Nothing
                    Dim cUnion As UnionBlock = Nothing
                    ' There are three shape kinds: a custom area type becomes a union from
                    ' ZDYAreaClass, graph type 93 becomes a circle whose diameter is the first map
                    ' value, and any other type becomes a polygon from GetPolePs. A failed build
                    ' skips the pole before anything is deleted.
                    If ZDYAreaClass.IsZDYArea(graphytype) Then
                        ZDYAreaClass.GetZDYgraphy(centerPt, GetPubId(Ls(j)), graphytype, rotate, cUnion, jxAngle)
                        If cUnion Is Nothing Then Continue For
                    ElseIf graphytype <> 93 Then
                        GraphySizeClass.GetPolePs(centerPt, rotate, poleps, pubid, graphytype, jxAngle)
                        If poleps Is Nothing Then Continue For
                    Else
                        GetMapInfoById(GetPubId(Ls(j)), Lens)
                        If Lens Is Nothing Then Continue For
                    End If
                    ' The pen, pattern and font codes were read from the old parts above, so they
                    ' survive this delete and are reapplied below.
                    CadObj.DeleteObject(realno, rec.fid)
                    CadObj.DeleteObject(realno + 1, rec.fid)
                    CadObj.DeleteObject(realno + 2, rec.fid)

                    If ZDYAreaClass.IsZDYArea(graphytype) Then
                        cUnion.PenCode = poleGb.PenCode
                        AddGraphy(cUnion, realno, rec)
                        cUnion.PatternCode = fillGb.PatternCode
                        AddGraphy(cUnion, realno + 1, rec)
                        AddFont(realno + 2, rec, CadObj, GetLabPt(cUnion), GetLabPt(cUnion), fontGb.PenCode)
                    ElseIf graphytype <> 93 Then
                        AddLines(realno, rec, CadObj, poleps)
                        AddLines(realno + 1, rec, CadObj, poleps, poleGb.PenCode, fillGb.PatternCode)
                        AddFont(realno + 2, rec, CadObj, GetLabPt(poleps), GetLabPt(poleps), fontGb.PenCode)
                    Else
                        ' The circle radius is half the map value, and the label sits one radius
                        ' right of and one radius above the centre; a value of 400 gives radius
                        ' 200 and a label at the centre plus (200, 200).
                        AddElliPs(realno, rec, CadObj, centerPt, Lens(0) / 2, poleGb.PenCode, 0)
                        AddElliPs(realno + 1, rec, CadObj, centerPt, Lens(0) / 2, poleGb.PenCode, fillGb.PatternCode)
                        Dim txtPt As New PointDouble(centerPt.X + Lens(0) / 2, centerPt.Y + Lens(0) / 2)
                        AddFont(realno + 2, rec, CadObj, txtPt, txtPt, fontGb.PenCode)
                    End If
                Next
            End If
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Recomputes and rewrites every sill of the types mapped to pubid: line sills through
    ''' GetRedrawCTps and EditCT, arc sills through GetRedrawArcCTps and EditArcCT. Sills whose
    ''' points cannot be computed are left as they are, and this routine does no repaint itself.
    ''' </summary>
    Public Sub ReDrawCT(ByVal InputCadObj As CadLib.CadCore, ByVal pubid As Integer)
        CadObj = InputCadObj
        Dim Gs() As Integer = Nothing
        Dim Ls() As Integer = Nothing
        GetTypebyPubId(pubid, Gs, Ls)

        If Ls Is Nothing Then Return

        Dim Lfid() As Integer = Nothing

        Dim j As Integer
        For j = 0 To Ls.Length - 1
            Dim realno As Integer
            realno = GetRealCNO(Gs(j), QFGLCNO)
            GetFidsByType(realno, CadObj, Ls(j), Lfid)
            If Lfid Is Nothing OrElse Lfid.Length = 0 Then Continue For

            Dim gb As GraphicsBlock
            Dim i As Integer
            For i = 0 To Lfid.Length - 1
                gb = CadObj.GetObjValue(realno, Lfid(i))
                If gb Is Nothing Then Continue For

                If TypeOf gb Is PolyLineBlock Then
                    Dim CTps() As PointDouble = Nothing
                    If Not GetRedrawCTps(realno, Lfid(i), CTps) Then Continue For
                    If Not CTps Is Nothing AndAlso CTps.Length <> 0 Then EditCT(realno, Lfid(i), CTps)
                Else
                    Dim CTps() As PointDouble = Nothing
                    If Not GetRedrawArcCTps(realno, Lfid(i), CTps) Then Continue For
                    If Not CTps Is Nothing AndAlso CTps.Length <> 0 Then EditArcCT(realno, Lfid(i), CTps)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Redraws all components of pubid's types, dispatching on class name. Sills and wall poles go
    ''' to their own routines; every other class is redrawn as a band whose width comes from
    ''' GetFLWidth. Trace points are reset and the view repainted afterwards, except when the band
    ''' branch finds no mapped types.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal thecadObj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        Dim ClassName As String
        ClassName = GetClassNameByPubid(pubid)
        Dim mrid() As Integer = Nothing : Const wallHoleCname As String = "窗台" : Const wallPoleCname As String = "墙构造柱"
        If ClassName = wallHoleCname Then
            ReDrawCT(thecadObj, pubid)
        ElseIf ClassName = wallPoleCname Then
            ReDrawWallPole(thecadObj, pubid, graphytype)
        Else
            CadObj = thecadObj

            Dim Gs() As Integer = Nothing
            Dim Ls() As Integer = Nothing
            GetTypebyPubId(pubid, Gs, Ls)
            If Ls Is Nothing Then Return

            Dim j As Integer
            For j = 0 To Ls.Length - 1
                Dim cno, i As Integer
                cno = GetRealCNO(Gs(j), QFGLCNO)
                GetFidsByType(cno, CadObj, Ls(j), mrid)
                If mrid Is Nothing OrElse mrid.Length = 0 Then Continue For

                Dim gb As GraphicsBlock
                For i = 0 To mrid.Length - 1
                    gb = CadObj.GetObjValue(cno, mrid(i))
                    If gb Is Nothing Then Continue For
                    Dim flwidth As Integer

                    flwidth = GetFLWidth(cno, mrid(i), graphytype)
                    If flwidth = -1 Then Continue For

                    If TypeOf gb Is PolyLineBlock Then
                        Dim lineps1() As PointDouble = Nothing
                        Dim lineps2() As PointDouble = Nothing
                        ' Half the width goes to GetGirderPs, which yields the axis points and
                        ' outline for EditL; a width of 240 puts 120 on each side.
                        GraphySizeClass.GetGirderPs(CType(gb, PolyLineBlock).ps(0), CType(gb, PolyLineBlock).ps(1), CInt(flwidth / 2), lineps1, lineps2)
                        EditL(lineps1, lineps2, cno, mrid(i), Ls(j))
                    Else
                        Dim Originpt As PointDouble = Nothing
                        Dim Radius As Double = 0
                        Dim EndAngle As Double = 0
                        Dim startAngle As Double = 0
                        Originpt = GetOriginPtByMbr(CType(gb, ArcBlock).DblMbr)
                        Radius = GetRadiusByMbr(CType(gb, ArcBlock).DblMbr)
                        EndAngle = 360 - CType(gb, ArcBlock).EndAng : startAngle = 360 - CType(gb, ArcBlock).StartAng
                        ' The converted end angle is passed as the start, following the mirrored
                        ' convention for stored arcs.
                        EditArcL(Originpt, Radius, EndAngle, startAngle, CInt(flwidth / 2), cno, mrid(i), Ls(j))
                    End If
                Next
            Next
        End If
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Copies all components from paper yPaperId to mPaperId. ClearLayer is applied to the three
    ''' destination layers with the component's pen code, the layers are initialised, and CopyCom
    ''' supplies matching lists of old and new types. Each source object of an old type is appended
    ''' to the three destination layers under a fresh fid, with the new type and caption. The CadObj
    ''' parameter shadows the field, so all of this works on the CadCore passed in.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim layerNos(2) As Integer
        layerNos(0) = CadObj.GetRealFno(mPaperId, QFGLCNO)
        layerNos(1) = CadObj.GetRealFno(mPaperId, QFGLCNO1)
        layerNos(2) = CadObj.GetRealFno(mPaperId, QFGLFCNO)
        Dim dstNo As Integer
        Dim newTypes(), oldTypes() As Integer
        Dim pencode As Integer = GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(layerNos, pencode, CadObj)
        InitLayer("圈,反,过梁", mPaperId)
        oldTypes = Nothing
        newTypes = Nothing
        CopyCom(yPaperId, mPaperId, comptype, oldTypes, newTypes)
        Dim srcNo As Integer = 0
        dstNo = 0
        srcNo = CadObj.GetRealFno(yPaperId, QFGLCNO)
        dstNo = CadObj.GetRealFno(mPaperId, QFGLCNO)
        If oldTypes Is Nothing Then Return

        Dim j As Integer
        For j = 0 To oldTypes.Length - 1
            Dim fids() As Integer = Nothing
            ' Source objects are selected by field 2 equal to the old type, and newTypes(j) is the
            ' replacement for oldTypes(j).
            CadObj.GetFidsByField(srcNo, fids, 2, oldTypes(j))
            If fids IsNot Nothing AndAlso fids.Length <> 0 Then
                Dim newType As Integer = newTypes(j)
                Dim rec As New GraphyRec
                rec.caption = GetNameByType(newType)
                rec.type = newType
                Dim i As Integer
                For i = 0 To fids.Length - 1
                    Dim oldFid As Integer = fids(i)
                    ' One fid from ProjFid.NextVal is shared by the three copied parts, so they
                    ' stay linked on the destination paper.
                    Dim newFid As Integer = ProjFid.NextVal
                    Dim paramstr As Integer = LayParamClass.EditLayParam(CadObj, srcNo, oldFid, 0, 0)
                    rec.status = paramstr
                    rec.fid = newFid
                    Dim gb As GraphicsBlock = CadObj.GetObjValue(srcNo, oldFid)
                    CadObj.AppendObject(dstNo, gb, rec)
                    gb = CadObj.GetObjValue(srcNo + 1, oldFid)
                    CadObj.AppendObject(dstNo + 1, gb, rec)
                    gb = CadObj.GetObjValue(srcNo + 2, oldFid)
                    CadObj.AppendObject(dstNo + 2, gb, rec)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Angle in degrees subtended by an arc of the given length: 500 on radius 1000 gives 500 × 360
    ''' / (2000π), about 28.65. A zero radius divides by zero in floating point, giving infinity, or
    ''' NaN when the length is also zero.
    ''' </summary>
    Public Function GetArcAngleByLength(ByVal Radius As Double, ByVal Length As Integer) As Double
        Return (Length * 360) / (2 * Radius * Math.PI)
    End Function

    ''' <summary>
    ''' Full thickness of the host wall, or 0 when no wall is found; callers halve it for the band
    ''' width.
    ''' </summary>
    Private Function GetQFGGirderWidth(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim wfno As Integer = 0
        Dim wfid As Integer = 0
        If GetWallfid(fno, fid, wfno, wfid) Then
            Return GetWallPlyByFid(wfno, wfid)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Adds a new line sill under a fresh fid, drawn with the type's pen code: the axis
    ''' ps(0)-ps(1), a four-line union outline, and a label offset by half the depth from ps(2) to
    ''' ps(4). ps is expected to hold six points in the order GetCTps builds them.
    ''' </summary>
    Public Sub ApendCT(ByVal type As Integer, ByVal ps() As PointDouble)
        Dim girderHeightLen As Double
        Dim paramstr As Integer
        paramstr = LayParamClass.ApendLayParam()

        Dim lineGbs() As PolyLineBlock
        Dim f As Integer
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal : rec.type = type : rec.status = paramstr : rec.caption = GetNameByType(rec.type)
        f = GetLayPenCode(type)
        AddLine(RealQFGLCNO, rec, ps(0), ps(1), f)
        ReDim lineGbs(3)
        lineGbs(0) = LineObj(ps(2), ps(3))
        lineGbs(1) = LineObj(ps(4), ps(5))
        lineGbs(2) = LineObj(ps(2), ps(4))
        lineGbs(3) = LineObj(ps(3), ps(5))
        AddUnion(RealQFGLCNO1, rec, CadObj, lineGbs, CType(Nothing, ArcBlock()), f, f)
        girderHeightLen = CalcDistance(ps(2), ps(4))
        AddLineFont(RealQFGLFCNO, rec, CadObj, ps(0), ps(1), CInt(girderHeightLen / 2), f)
    End Sub

    ''' <summary>
    ''' Adds a new arc sill. The sweep is the angle that ps(0) and ps(1) make at OriginPt, and the
    ''' start angle comes from ps(0) and the centre. The two outline arcs therefore run through
    ''' ps(2) and ps(4) at their distances from the centre and are closed by radial lines. The axis
    ''' arc uses the given Radius, and the label has offset 0.
    ''' </summary>
    Public Sub ApendArcCT(ByVal type As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal ps() As PointDouble)
        If ps Is Nothing Then Return
        If ps.Length < 6 Then Return

        Dim linkGbs() As ArcBlock
        Dim paramstr As Integer
        Dim lineGbs() As PolyLineBlock
        Dim f As Integer
        Dim TmpRadius As Double
        Dim StartAngle As Double = 0
        Dim ptn As PointDouble = OriginPt
        Dim SweepAngle As Double = GetTowLinesAngle(ps(0), ps(1), ptn)
        StartAngle = GetLineAngle(ps(0), ptn)

        ReDim linkGbs(1)
        TmpRadius = 0
        TmpRadius = CalcDistance(ptn, ps(2))
        linkGbs(0) = ArcObj(ptn, TmpRadius, StartAngle, StartAngle + SweepAngle)
        TmpRadius = CalcDistance(ptn, ps(4))
        linkGbs(1) = ArcObj(ptn, TmpRadius, StartAngle, StartAngle + SweepAngle)

        ReDim lineGbs(1)
        lineGbs(0) = LineObj(ps(2), ps(4))
        lineGbs(1) = LineObj(ps(3), ps(5))

        paramstr = LayParamClass.ApendLayParam()
        Dim newFid As Integer = ProjFid.NextVal
        Dim rec As New GraphyRec
        rec.fid = newFid : rec.type = type : rec.status = paramstr : rec.caption = GetNameByType(type)
        f = GetLayPenCode(type)
        AddUnion(RealQFGLCNO1, rec, CadObj, lineGbs, linkGbs, f, f)
        AddArc(RealQFGLCNO, rec, CadObj, ptn, Radius, StartAngle, StartAngle + SweepAngle, f)
        AddArcFont(RealQFGLFCNO, rec, CadObj, ptn, Radius, StartAngle, StartAngle + SweepAngle, 0, f)
    End Sub

    '得到直线窗台点
    Public Function GetCTps(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal flag As Integer, ByVal mfno As Integer, ByVal mfid As Integer, ByRef ps() As PointDouble, ByVal type As Integer) As Boolean

        ' Builds the six sill points along the line from linept1 to linept2. They are laid along
        ' +X from linept1, with the wall half offset against flag and the rest along it, then
        ' every point is rotated about linept1 by GetLineAngle(linept2, linept1). With a 240 wall,
        ' a depth of 300 and flag 1, ps(2) lies 120 below the baseline and ps(4) 180 above it;
        ' flag -1 swaps the sides.
        Dim lineLen As Integer
        Dim wallplyid As Integer
        Dim CTLeftLen As Integer

        Dim sdWallLen As Integer
        Dim wallpgno As Integer
        Dim wallfid As Integer

        Dim t As Double
        Dim num As Integer
        If Not GetWallfid(mfno, mfid, wallpgno, wallfid) Then Return False

        Dim doorWidth As Integer = GetCTWidthByWallfnofid(wallpgno, wallfid, type)
        wallplyid = GetWallPlyByFid(wallpgno, wallfid)
        If wallplyid = -1 Then Return False
        sdWallLen = CInt(wallplyid / 2)
        ' CTLeftLen is the depth left past the wall half; for graph type 100 the depth is the wall
        ' thickness itself, so each side gets half the wall.
        CTLeftLen = doorWidth - sdWallLen

        ' CInt rounds the length to a whole number, so the rebuilt far end can differ slightly
        ' from linept2.
        lineLen = CInt(CalcDistance(linept1, linept2))
        ReDim ps(5)

        ps(0).X = linept1.X + lineLen
        ps(0).Y = linept1.Y
        ps(1) = linept1
        ps(2).X = ps(0).X
        ps(2).Y = ps(0).Y - sdWallLen * flag
        ps(3).X = ps(1).X
        ps(3).Y = ps(2).Y
        ps(4).X = ps(0).X
        ps(4).Y = ps(0).Y + CTLeftLen * flag
        ps(5).X = ps(1).X
        ps(5).Y = ps(0).Y + CTLeftLen * flag
        t = GetLineAngle(linept2, linept1)
        For num = 0 To ps.Length - 1
            RotatePoint(ps(num), t, linept1)
        Next
        Return True
    End Function

    '旧的，方便修改图元名称逻辑
    Public Function GetOldCTps(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal flag As Integer, ByVal mfno As Integer, ByVal mfid As Integer, ByRef ps() As PointDouble, ByVal type As Integer) As Boolean
        ' Variant of GetCTps for an existing sill. When GetCTdirection of mfno/mfid is positive,
        ' the given points stay as the axis, the offsets follow that stored direction, and flag is
        ' not used. Otherwise the points are laid out exactly as in GetCTps.
        Dim doorWidth As Integer
        Dim lineLen As Integer
        Dim Dirc As Double
        Dim wallplyid As Integer
        Dim CTLeftLen As Integer

        Dim sdWallLen As Integer
        Dim wallpgno As Integer
        Dim wallfid As Integer

        If Not GetWallfid(mfno, mfid, wallpgno, wallfid) Then Return False
        doorWidth = GetCTWidthByWallfnofid(wallpgno, wallfid, type)
        wallplyid = GetWallPlyByFid(wallpgno, wallfid)
        If wallplyid = -1 Then Return False
        sdWallLen = CInt(wallplyid / 2)
        CTLeftLen = doorWidth - sdWallLen

        lineLen = CInt(CalcDistance(linept1, linept2))
        Dirc = GetCTdirection(mfno, mfid)
        ReDim ps(5)

        If Dirc > 0 Then                '倾斜角度大于0时
            ps(0) = linept1
            ps(1) = linept2
            ps(2) = GetExtendPt(ps(0), Dirc + 180, sdWallLen)
            ps(3) = GetExtendPt(ps(1), Dirc + 180, sdWallLen)
            ps(4) = GetExtendPt(ps(0), Dirc, CTLeftLen)
            ps(5) = GetExtendPt(ps(1), Dirc, CTLeftLen)
        Else
            ps(0).X = linept1.X + lineLen
            ps(0).Y = linept1.Y
            ps(1) = linept1
            ps(2).X = ps(0).X
            ps(2).Y = ps(0).Y - sdWallLen * flag
            ps(3).X = ps(1).X
            ps(3).Y = ps(2).Y
            ps(4).X = ps(0).X
            ps(4).Y = ps(0).Y + CTLeftLen * flag
            ps(5).X = ps(1).X
            ps(5).Y = ps(0).Y + CTLeftLen * flag
            Dim T As Double
            T = GetLineAngle(linept2, linept1)
            Dim num As Integer
            For num = 0 To ps.Length - 1
                RotatePoint(ps(num), T, linept1)
            Next
        End If
        Return True
    End Function

    '得到弧形窗台点
    Public Function GetArcCtps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByRef startAngle As Double, ByRef endAngle As Double, ByVal mfno As Integer, ByVal mfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer, ByVal length As Integer) As Boolean
        ' Builds the six points of an arc sill around OriginPt. The start and end angles are first
        ' widened by the angle that length covers on radius, and the ByRef angles return the
        ' widened values to the caller. ps(0) and ps(1) lie on radius, ps(2) and ps(3) half a wall
        ' inward against flag, and ps(4) and ps(5) CTLeftLen outward. Radius 1000 and length 100
        ' widen each end by about 5.73 degrees; length 0 keeps the angles.
        Dim doorWidth As Integer
        Dim wallplyid As Integer
        Dim CTLeftLen As Integer

        Dim sdWallLen As Integer

        Dim wallpgno As Integer
        Dim wallfid As Integer
        If Not GetWallfid(mfno, mfid, wallpgno, wallfid) Then Return False
        doorWidth = GetCTWidthByWallfnofid(wallpgno, wallfid, type)
        wallplyid = GetWallPlyByFid(wallpgno, wallfid)
        If wallplyid = -1 Then Return False
        sdWallLen = CInt(wallplyid / 2)
        CTLeftLen = doorWidth - sdWallLen
        Dim virtualAngle As Double
        virtualAngle = GetArcAngleByLength(radius, length)
        startAngle = startAngle - virtualAngle
        endAngle = endAngle + virtualAngle
        Dim ctlps(1) As PointDouble
        ReDim ps(5)

        GetArcTowPs(OriginPt, radius, startAngle, endAngle, ctlps)
        ps(0) = ctlps(0)
        ps(1) = ctlps(1)
        GetArcTowPs(OriginPt, radius - sdWallLen * flag, startAngle, endAngle, ctlps)
        ps(2) = ctlps(0)
        ps(3) = ctlps(1)
        GetArcTowPs(OriginPt, radius + CTLeftLen * flag, startAngle, endAngle, ctlps)
        ps(4) = ctlps(0)
        ps(5) = ctlps(1)
        Return True
    End Function

    ''' <summary>
    ''' Changes existing components to a new type by deleting each one and adding a replacement
    ''' under a fresh fid, dispatching on the new type's class name. Points and widths are computed
    ''' before Delete because those helpers read the old object and its host wall. Sills keep their
    ''' geometry, wall poles are rebuilt from their stored parameters, and other classes become
    ''' bands of half the host wall's thickness.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Const windowSillCname As String = "窗台"
        Const wallPoleCname As String = "墙构造柱"
        Dim ClassName As String = GetClassName(type)
        Dim i As Integer
        If ClassName = windowSillCname Then     '对窗台类型图元进行名称变更 
            If fids Is Nothing Then Return
            If fids.Length = 0 Then Return

            For i = 0 To fids.Length - 1
                Dim gb As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fids(i))
                ' A missing object returns from the whole method, leaving later fids unchanged and
                ' skipping the repaint.
                If gb Is Nothing Then Return
                If TypeOf gb Is PolyLineBlock Then
                    Dim CTps() As PointDouble = Nothing
                    GetChangNameCTps(GetRealCNO(QFGLCNO), fids(i), CTps, type)
                    If CTps Is Nothing Then Continue For
                    If CTps.Length = 0 Then Continue For
                    Delete(RealQFGLCNO, fids(i))
                    ApendCT(type, CTps)
                Else
                    Dim CTps() As PointDouble = Nothing
                    Dim gbLen As Double = gb.CalcLen
                    GetChangNameArcCTps(GetRealCNO(QFGLCNO), fids(i), CTps, type, CInt(gbLen))
                    If CTps Is Nothing Then Continue For
                    Delete(RealQFGLCNO, fids(i))
                    ' The centre and radius come from gb, which was read before the delete.
                    ApendArcCT(type, GetOriginPtByMbr(CType(gb, ArcBlock).DblMbr), GetRadiusByMbr(CType(gb, ArcBlock).DblMbr), CTps)

                End If
            Next
            CadObj.Repaint(1)
        ElseIf ClassName = wallPoleCname Then   '对墙构造柱类型图元进行名称变更

            Dim featureid As Integer = 0
            For i = 0 To fids.Length - 1
                featureid = fids(i)
                Dim centerLocx, centerLocy, rotate, jxAngle As Double
                rotate = 0 : jxAngle = 0
                If Not LayParamClass.GetPoleParam(CadObj, RealQFGLCNO, featureid, centerLocx, centerLocy, rotate, jxAngle) Then Continue For

                Dim centerPt As New PointDouble(centerLocx, centerLocy)
                ' The graph type is taken from the new type, so a pole can change its shape kind,
                ' for example from a polygon to a circle.
                Dim graphyType As Integer = GetGraphytype(GetPubId(type))

                Dim Lens() As Integer = Nothing
                Dim poleps() As PointDouble = Nothing
                Dim cUnion As UnionBlock = Nothing
                If ZDYAreaClass.IsZDYArea(graphyType) Then
                    ZDYAreaClass.GetZDYgraphy(centerPt, GetPubId(type), graphyType, rotate, cUnion, jxAngle)
                    If cUnion Is Nothing Then Continue For
                ElseIf graphyType <> 93 Then
                    GraphySizeClass.GetPolePs(centerPt, rotate, poleps, GetPubId(type), graphyType, jxAngle)
                    If poleps Is Nothing Then Continue For
                Else
                    GetMapInfoById(GetPubId(type), Lens)
                    If Lens Is Nothing Then Continue For
                End If
                Delete(RealQFGLCNO, featureid)
                If ZDYAreaClass.IsZDYArea(graphyType) Then
                    ' A custom shape goes in as a single GraphicsBlock with -1 in place of the
                    ' stored angle; a circle gets half the first map value as its radius, rounded
                    ' by CInt.
                    ApendWallPole(centerPt, rotate, CType(cUnion, GraphicsBlock), type, -1)
                ElseIf graphyType <> 93 Then
                    ApendWallPole(centerPt, rotate, poleps, type, jxAngle)
                Else
                    'GET ARC R VALUE 
                    ApendArcWallPole(centerPt, CInt(Lens(0) / 2), type, jxAngle)
                End If
            Next
        Else
            If fids Is Nothing Then Return
            If fids.Length = 0 Then Return
            For i = 0 To fids.Length - 1
                Dim gb As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fids(i))
                ' The width is taken before Delete because GetQFGGirderWidth finds the host wall
                ' through the old object. It is half the wall thickness, 120 for a 240 wall, and 0
                ' when no wall is found.
                Dim girdWidth As Integer = CInt(GetQFGGirderWidth(RealQFGLCNO, fids(i)) / 2)
                If gb Is Nothing Then Return
                Delete(RealQFGLCNO, fids(i))
                If TypeOf gb Is PolyLineBlock Then
                    Dim ps1(), ps2() As PointDouble
                    Dim linePt1, linePt2 As PointDouble
                    ps1 = Nothing : ps2 = Nothing
                    linePt1 = CType(gb, PolyLineBlock).ps(0)
                    linePt2 = CType(gb, PolyLineBlock).ps(1)
                    GraphySizeClass.GetGirderPs(linePt1, linePt2, girdWidth, ps1, ps2)
                    ApendQFGGirder(ps1, ps2, type)
                Else
                    ApendArcQFGGirder(GetOriginPtByMbr(CType(gb, ArcBlock).DblMbr), GetRadiusByMbr(CType(gb, ArcBlock).DblMbr), 360 - CType(gb, ArcBlock).EndAng, 360 - CType(gb, ArcBlock).StartAng, girdWidth, type)
                End If
            Next
        End If
        CadObj.Repaint(1)
    End Sub

    '重绘指定构件
    Public Sub ReDrawByWallfid(ByVal theCadObj As CadLib.CadCore, ByVal fid As Integer, ByVal type As Integer)
        ' Rewrites one component in place under its existing fid, according to the class of type.
        ' Sills get freshly computed points, wall poles are left alone, and other classes are
        ' redrawn as bands of half the host wall thickness. The CadCore passed in becomes CadObj
        ' for this call and later ones.
        CadObj = theCadObj
        Dim ClassName As String = GetClassName(type)
        Const windowSillCname As String = "窗台" : Const wallPoleCname As String = "墙构造柱"

        If ClassName = windowSillCname Then     '窗台
            Dim gb As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fid)
            If gb Is Nothing Then Return
            If TypeOf gb Is PolyLineBlock Then
                Dim ctps() As PointDouble = Nothing
                GetChangNameCTps(GetRealCNO(QFGLCNO), fid, ctps, type)
                ' If the points cannot be computed, ctps stays Nothing and EditCT returns without
                ' changes.
                EditCT(RealQFGLCNO, fid, ctps)
            Else
                Dim ctps() As PointDouble = Nothing
                Dim gbLen As Double = gb.CalcLen
                GetChangNameArcCTps(GetRealCNO(QFGLCNO), fid, ctps, type, CInt(gbLen))
                EditArcCT(RealQFGLCNO, fid, ctps)
            End If
            CadObj.Repaint(1)
        ElseIf ClassName = wallPoleCname Then   '墙构造柱
            Return
        Else
            Dim gb As GraphicsBlock = CadObj.GetObjValue(RealQFGLCNO, fid)
            Dim flwidth As Integer = CInt(GetQFGGirderWidth(RealQFGLCNO, fid) / 2)
            If gb Is Nothing Then Return
            If TypeOf gb Is PolyLineBlock Then
                Dim linePt1, linePt2 As PointDouble
                linePt1 = CType(gb, PolyLineBlock).ps(0)
                linePt2 = CType(gb, PolyLineBlock).ps(1)
                Dim ps1(), ps2() As PointDouble
                ps1 = Nothing : ps2 = Nothing
                GraphySizeClass.GetGirderPs(linePt1, linePt2, flwidth, ps1, ps2)
                EditL(ps1, ps2, RealQFGLCNO, fid, type)
            Else
                EditArcL(GetOriginPtByMbr(CType(gb, ArcBlock).DblMbr), GetRadiusByMbr(CType(gb, ArcBlock).DblMbr), 360 - CType(gb, ArcBlock).EndAng, 360 - CType(gb, ArcBlock).StartAng, flwidth, RealQFGLCNO, fid, type)
            End If
        End If

    End Sub

    '新建墙构造柱
    Public Sub ApendWallPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal poleps() As PointDouble, ByVal type As Integer, ByVal jxAng As Double)
        ' Adds a polygon wall pole under a fresh fid. ApendPoleParam stores its centre, rotation
        ' and angle, which ReDrawWallPole and ChangeNameCPT later read back to rebuild it. The
        ' same points go to the base layer with pattern 0 and to the fill layer with the type's
        ' code as pattern, and the label sits at GetLabPt of the points.
        If poleps Is Nothing Then Return

        Dim paramstr As Integer
        paramstr = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim rec As New GraphyRec
        rec.type = type
        rec.fid = ProjFid.NextVal
        rec.status = paramstr
        rec.caption = GetNameByType(rec.type)

        Dim codexy As Integer = GetLayPenCode(rec.type)
        AddLines(RealQFGLCNO, rec, CadObj, poleps, codexy, 0)
        AddLines(RealQFGLCNO1, rec, CadObj, poleps, codexy, codexy)
        Dim labPt As PointDouble = GetLabPt(poleps)
        AddFont(RealQFGLFCNO, rec, CadObj, labPt, labPt, codexy)
    End Sub

    '新建墙构造柱
    Public Sub ApendWallPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double)
        ' Union-shape overload: the same block is appended to the base layer and the fill layer,
        ' with PenCode set before the first append and PatternCode set only after it. The block
        ' must be a UnionBlock for GetLabPt.
        If graphy Is Nothing Then Return
        Dim paramstr As Integer
        paramstr = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim rec As New GraphyRec
        rec.type = type
        rec.fid = ProjFid.NextVal
        rec.status = paramstr
        rec.caption = GetNameByType(rec.type)

        Dim codexy As Integer = GetLayPenCode(rec.type)
        graphy.PenCode = codexy
        AddGraphy(graphy, RealQFGLCNO, rec)
        graphy.PatternCode = codexy
        AddGraphy(graphy, RealQFGLCNO1, rec)
        Dim labPt As PointDouble = GetLabPt(CType(graphy, UnionBlock))
        AddFont(RealQFGLFCNO, rec, CadObj, labPt, labPt, codexy)
    End Sub

    ''' <summary>
    ''' Adds a circular wall pole of radius r. The rotation is stored as 0, and the label is placed
    ''' r to the right of the centre and r + 100 above it, so r = 200 puts it at the centre plus
    ''' (200, 300).
    ''' </summary>
    Public Sub ApendArcWallPole(ByVal CenterPt As PointDouble, ByVal r As Double, ByVal type As Integer, ByVal jxAng As Double)

        Dim paramstr As Integer
        paramstr = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, 0, jxAng)

        Dim rec As New GraphyRec
        rec.type = type
        rec.fid = ProjFid.NextVal
        rec.status = paramstr
        rec.caption = GetNameByType(rec.type)

        Dim codexy As Integer = GetLayPenCode(rec.type)
        AddElliPs(RealQFGLCNO, rec, CadObj, CenterPt, r, codexy, 0)
        AddElliPs(RealQFGLCNO1, rec, CadObj, CenterPt, r, codexy, codexy)

        Dim txtPt As PointDouble
        txtPt.X = CenterPt.X + r : txtPt.Y = CenterPt.Y + r + 100
        AddFont(RealQFGLFCNO, rec, CadObj, txtPt, txtPt, codexy)

    End Sub


    '得到窗台预览点
    Private Function GetChangNameCTps(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer) As Boolean
        ' Recomputes the six points of an existing line sill for a new type from its stored axis,
        ' via GetOldCTps with flag 1, so a positive stored direction is kept.
        Dim Gb As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Gb Is Nothing Then Return False

        Dim CTpstart, CTpEnd As PointDouble
        CTpstart = CType(Gb, PolyLineBlock).ps(0)
        CTpEnd = CType(Gb, PolyLineBlock).ps(1)
        Return GetOldCTps(CTpstart, CTpEnd, 1, fno, fid, ps, type)
    End Function

    ''' <summary>
    ''' Arc counterpart of GetChangNameCTps, reading the centre, radius and converted angles from
    ''' the stored arc.
    ''' </summary>
    Private Function GetChangNameArcCTps(ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer, ByVal length As Integer) As Boolean
        Dim OriginPt As PointDouble
        Dim Radius, EdAngle, StartAngle As Double
        Dim Gb As GraphicsBlock
        Gb = CadObj.GetObjValue(fno, fid)
        OriginPt = GetOriginPtByMbr(CType(Gb, ArcBlock).DblMbr)
        Radius = GetRadiusByMbr(CType(Gb, ArcBlock).DblMbr)
        EdAngle = 360 - CType(Gb, ArcBlock).EndAng
        StartAngle = 360 - CType(Gb, ArcBlock).StartAng
        ' The converted end is passed as the start, with flag 1 and no widening, since the stored
        ' arc already spans the sill.
        Return GetArcCtps(OriginPt, Radius, EdAngle, StartAngle, fno, fid, 1, ps, type, 0)
    End Function


    ''' <summary>
    ''' Adds a new line band under a fresh fid. ps1 is the axis and ps2 the outline, drawn on the
    ''' fill layer with the type's code as pattern; the label offset is the distance from ps2(1) to
    ''' ps2(2), the band's width.
    ''' </summary>
    Public Sub ApendQFGGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer)

        Dim paramstr As Integer
        paramstr = LayParamClass.ApendLayParam()

        Dim f As Integer
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal : rec.type = type : rec.status = paramstr : rec.caption = GetNameByType(rec.type)
        f = GetLayPenCode(type)
        AddLines(RealQFGLCNO, rec, CadObj, ps1, f, 0)
        AddLines(RealQFGLCNO1, rec, CadObj, ps2, f, f)
        AddLineFont(RealQFGLFCNO, rec, CadObj, ps1(0), ps1(1), CInt(CalcDistance(ps2(1), ps2(2))), f)
    End Sub

    '添加圆弧过梁
    Public Sub ApendArcQFGGirder(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Ply As Integer, ByVal type As Integer)

        ' Adds a new arc band built like EditArcL: Ply is the half width, the outline union holds
        ' arcs at Radius ± Ply and two radial lines, and the label offset is 200 + Ply.
        Dim paramstr As Integer
        paramstr = LayParamClass.ApendLayParam()

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal : rec.type = type : rec.status = paramstr : rec.caption = GetNameByType(type)

        Dim f As Integer
        f = GetLayPenCode(type)
        AddArc(RealQFGLCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, f)
        Dim QFGUlines(1) As PolyLineBlock
        Dim QFGlPolys() As PointDouble = Nothing
        Dim QFGrPylys() As PointDouble = Nothing
        GetArcTowPs(OriginPt, Radius - Ply, StartAngle, EndAngle, QFGlPolys)
        GetArcTowPs(OriginPt, Radius + Ply, StartAngle, EndAngle, QFGrPylys)
        QFGUlines(0) = LineObj(QFGlPolys(0), QFGrPylys(0))
        QFGUlines(1) = LineObj(QFGlPolys(1), QFGrPylys(1))
        Dim QFGUarc(1) As ArcBlock
        QFGUarc(0) = ArcObj(OriginPt, Radius - Ply, StartAngle, EndAngle)
        QFGUarc(1) = ArcObj(OriginPt, Radius + Ply, StartAngle, EndAngle)
        AddUnion(RealQFGLCNO1, rec, CadObj, QFGUlines, QFGUarc, f, f)
        AddArcFont(RealQFGLFCNO, rec, CadObj, OriginPt, Radius, StartAngle, EndAngle, 200 + Ply, f)
    End Sub

    '检查圈过梁 ： 重复重叠 
    Public Function IsQFGRepeat(ByVal wfno As Integer, ByVal wfid As Integer, ByVal type As Integer) As Boolean

        ' Reports whether a component of type would duplicate one already on the wall at wfid. A
        ' duplicate is an object on the base layer, within the wall's bounding rectangle, drawn
        ' with the type's pen code or the next one, whose height range crosses the new one and
        ' which IsSameGraphy matches to the wall. A missing wall counts as a duplicate, and no
        ' nearby objects means none.
        Dim wallgb As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), wfid)
        If wallgb Is Nothing Then Return True
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(wallgb, mbr)
        Dim lens() As Integer = Nothing
        CadObj.GetLayerObj(RealQFGLCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, lens, True)
        If lens Is Nothing Then Return False

        Dim pencode As Integer = GetLayPenCode(type)
        Dim ClassName As String = GetClassName(type)

        Dim qfgDownAndUp As Integer = 0
        Dim qfgDownAndUpUp As Integer = 0
        Dim curFloorHeight As Integer = PaperClass.GetFloorHeight(PaperClass.Getlayerfrom(CadObj.CurPaper))

        ' For the 反梁 class the range grows up from the bottom-elevation property, taken as 0 when
        ' not numeric. For other classes it hangs down from the top-elevation property, which
        ' defaults to the floor height: a floor of 3000 and a height of 200 give 2800 to 3000.
        If ClassName = "反梁" Then
            '底标高
            Dim s As String = GetInsProperPapram(type, "楼层 底标高(mm)")
            If IsNumeric(s) = False Then
                qfgDownAndUpUp = 0
            Else
                qfgDownAndUpUp = CInt(s)
            End If
            Dim qfgHeight As Integer
            qfgHeight = GraphySizeClass.GetQFGHeight(type)
            qfgDownAndUp = qfgDownAndUpUp + qfgHeight
        Else
            '顶标高
            Dim ss As String = GetInsProperPapram(type, "楼层 顶标高(mm)")
            If IsNumeric(ss) = False Then
                qfgDownAndUp = curFloorHeight
            Else
                qfgDownAndUp = CInt(ss)
            End If
            Dim qfgHeight As Integer
            qfgHeight = GraphySizeClass.GetQFGHeight(type)
            qfgDownAndUpUp = qfgDownAndUp - qfgHeight
        End If

        Dim i As Integer
        Dim gb As GraphicsBlock
        For i = 0 To lens.Length - 1
            gb = CadObj.GetObjValue(RealQFGLCNO, lens(i))
            ' Or evaluates both sides, and objects drawn with pencode + 1 also count as the same
            ' kind.
            If gb.PenCode = pencode Or gb.PenCode = pencode + 1 Then
                Dim gbup, gbdown As Integer
                gbdown = 0 : gbup = 0
                UpDownHeightClass.GetQFUDHeight(CadObj, RealQFGLCNO, lens(i), wfno, wfid, curFloorHeight, gbdown, gbup)
                If IsCross(qfgDownAndUp, qfgDownAndUpUp, gbup, gbdown, 0) AndAlso LayerObjectClass.IsSameGraphy(wallgb, gb) Then Return True
            End If
        Next

        Return False

    End Function

End Class
