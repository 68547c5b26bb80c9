' Adds straight lines and circular arcs to layer fno of CadObj so that new and existing shapes are
' split at every point where they meet. DrawLine and DrawArc are the entry points, and GirderLines
' and AddLineArc feed them. DrawLine first trims or removes existing collinear lines that the new
' one overlaps. LineBreak or ArcBreak then loads every shape inside the new shape's bounding box
' into shared buffers: MediPs/SelectFids/SelectTypes for line endpoint pairs and
' MidArcs/ArcSelectFids/ArcSelectTypes for arcs. It cuts those shapes at their crossings with the
' new shape, collects the crossings in CrossPS, and cuts the new shape at them last. ApendGirder
' writes every buffered piece back with a fresh fid and deletes the originals, and SetInitState
' clears the buffers, so these calls must run in that order, one shape at a time.
Imports CadLib
Imports Func

Public Class GirderBreakClass1
    Inherits ComponentLib.BaseComponet
    ''' <summary>
    ''' Flat list of line endpoints: the pair MediPs(2*i), MediPs(2*i+1) is the line described by
    ''' SelectFids(i) and SelectTypes(i), and the three arrays are grown together to stay aligned.
    ''' </summary>
    Public MediPs() As CadLib.PointDouble = Nothing
    Public SelectTypes() As Integer = Nothing
    ''' <summary>
    ''' A value of -1 marks a piece of the line being drawn, a positive value is the fid of the
    ''' existing line the piece came from, and 0 is skipped by ApendGirder.
    ''' </summary>
    Public SelectFids() As Integer = Nothing
    ''' <summary>
    ''' Arc pieces, index-aligned with ArcSelectFids and ArcSelectTypes, which use the same -1 / fid
    ''' / 0 marking as SelectFids; NewArcBreak and SaveOldArcInfo let EndAngle exceed 360 for an arc
    ''' that passes through 0.
    ''' </summary>
    Public MidArcs() As ComponentLib.ArcShape = Nothing
    Public ArcSelectFids() As Integer = Nothing
    Public ArcSelectTypes() As Integer = Nothing
    ''' <summary>
    ''' Arc being drawn by DrawArc; ArcBreak and the arc-breaking helpers read its centre, radius
    ''' and angles.
    ''' </summary>
    Public rArcs As New ComponentLib.ArcShape
    ''' <summary>
    ''' Distinct crossing points between the shape being drawn and existing shapes, gathered through
    ''' SaveCrossPS and used afterwards to cut the new shape.
    ''' </summary>
    Public CrossPS As New ArrayList
    ''' <summary>
    ''' Layer number used by every CadObj call in the class except the lookups in GirderLines, which
    ''' take their own fno parameter.
    ''' </summary>
    Public fno As Integer = 0
    ''' <summary>
    ''' Endpoints of the line being drawn; NewLineBreak rebuilds it into consecutive endpoint pairs,
    ''' one pair per piece.
    ''' </summary>
    Public rPS() As CadLib.PointDouble = Nothing
    ''' <summary>
    ''' Clears every buffer after a shape is committed so the next DrawLine or DrawArc starts from
    ''' empty buffers; fno is kept.
    ''' </summary>
    Private Sub SetInitState()
        MediPs = Nothing
        SelectFids = Nothing
        SelectTypes = Nothing
        MidArcs = Nothing
        ArcSelectFids = Nothing
        ArcSelectTypes = Nothing
        rArcs = New ComponentLib.ArcShape
        CrossPS.Clear()
        rPS = Nothing
    End Sub
    ''' <summary>
    ''' Redraws one stored shape through DrawLine or DrawArc; the fno parameter is used only for the
    ''' lookup, while the drawing works on the field fno. Arc angles are converted as 360 - EndAng
    ''' to 360 - StartAng, the same mapping GetOldArcInfoByfid uses, which swaps start and end.
    ''' </summary>
    Public Sub GirderLines(ByVal fno As Integer, ByVal fid As Integer)
        Dim TGrec As New GraphyRec
        Dim tObj As GraphicsBlock = Nothing
        tObj = CadObj.GetObjValue(fno, fid, TGrec)
        If tObj Is Nothing Then Exit Sub
        If TypeOf tObj Is PolyLineBlock Then
            ' Only the first two vertices of the polyline are used.
            DrawLine(DirectCast(tObj, PolyLineBlock).ps(0), DirectCast(tObj, PolyLineBlock).ps(1), TGrec.type)
        ElseIf TypeOf tObj Is ArcBlock Then
            '划弧
            DrawArc(ComponentMath.GetOriginPtByMbr(tObj.DblMbr), ComponentMath.GetRadiusByMbr(tObj.DblMbr), 360 - DirectCast(tObj, ArcBlock).EndAng, 360 - DirectCast(tObj, ArcBlock).StartAng, TGrec.type)
        End If
    End Sub
    ''' <summary>
    ''' Same as the single-fid overload for each fid in turn; each shape is committed before the
    ''' next, so later shapes are broken against earlier ones, and a fid with no object is skipped.
    ''' </summary>
    Public Sub GirderLines(ByVal fno As Integer, ByVal fids() As Integer)
        If fids Is Nothing Then Exit Sub
        Dim TGrec As New GraphyRec
        Dim tObj As GraphicsBlock = Nothing
        For i As Integer = 0 To fids.Length - 1
            tObj = CadObj.GetObjValue(fno, fids(i), TGrec)
            If tObj Is Nothing Then Continue For
            If TypeOf tObj Is PolyLineBlock Then
                DrawLine(DirectCast(tObj, PolyLineBlock).ps(0), DirectCast(tObj, PolyLineBlock).ps(1), TGrec.type)
            ElseIf TypeOf tObj Is ArcBlock Then
                '划弧
                DrawArc(ComponentMath.GetOriginPtByMbr(tObj.DblMbr), ComponentMath.GetRadiusByMbr(tObj.DblMbr), 360 - DirectCast(tObj, ArcBlock).EndAng, 360 - DirectCast(tObj, ArcBlock).StartAng, TGrec.type)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 两点是否代表一条线 如果是就找到已有的线是否存在且平行 如果有就删除 合并
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    Private Sub YCLLine(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        ' Finds every object in the bounding box of pt1-pt2 and passes each polyline with its fid
        ' to Parallel, which deletes or shortens it when it overlaps the new line; arcs are left
        ' alone and pt1 and pt2 are not changed here.
        Dim Tmbr As New MBRVar
        LayerObjectClass.GetMbrValue(pt1, pt2, Tmbr)
        Dim TObjFids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, Tmbr, fno, TObjFids)
        ' A null and an empty result both mean there is nothing to merge.
        If TObjFids Is Nothing Then Exit Sub
        If TObjFids.Length = 0 Then Exit Sub
        Dim tObj As GraphicsBlock = Nothing
        Dim tPt1 As New PointDouble, tPt2 As New PointDouble
        For i As Integer = 0 To TObjFids.Length - 1
            tObj = CadObj.GetObjValue(fno, TObjFids(i))
            If tObj Is Nothing Then Continue For
            If TypeOf tObj Is PolyLineBlock Then
                tPt1 = New PointDouble
                tPt2 = New PointDouble
                tPt1 = DirectCast(tObj, PolyLineBlock).ps(0)
                tPt2 = DirectCast(tObj, PolyLineBlock).ps(1)
                Parallel(pt1, pt2, tPt1, tPt2, TObjFids(i))
            End If
        Next

    End Sub
    Private Sub DeleteObj(ByVal fid As Integer)
        CadObj.DeleteObject(fno, fid)
    End Sub
    ''' <summary>
    ''' Replaces the existing line fid by two lines, Opt1-Npt1 and Opt2-Npt2, each with a fresh fid
    ''' from ProjFid and otherwise the old record; Parallel uses it when the new line lies inside an
    ''' existing one and cuts a gap out of it.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal Opt1 As PointDouble, ByVal Npt1 As PointDouble, ByVal Opt2 As PointDouble, ByVal Npt2 As PointDouble)
        Dim TGrec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, TGrec)
        ' The record is read before the delete so both replacement lines keep its type and other
        ' fields.
        CadObj.DeleteObject(fno, fid)
        TGrec.fid = ProjFid.NextVal
        AddLine(fno, TGrec, Opt1, Npt1, 0)
        TGrec.fid = ProjFid.NextVal
        AddLine(fno, TGrec, Opt2, Npt2, 0)
    End Sub
    ''' <summary>
    ''' Moves the existing line fid onto pt1-pt2 through EditLine, keeping its record; Parallel uses
    ''' it to cut a line down to the part the new line does not cover.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim TGrec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, TGrec)
        EditLine(fno, TGrec, CadObj, pt1, pt2)
    End Sub
    ''' <summary>
    ''' 两线段平行处理
    ''' </summary>
    ''' <param name="line1pt1"></param>
    ''' <param name="line1pt2"></param>
    ''' <param name="line2pt1"></param>
    ''' <param name="line2pt2"></param>
    Public Sub Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble,
                               ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)
        ' Resolves overlap between the new line (line1) and the existing line fid (line2),
        ' changing only line2 in CadObj, and does nothing unless the two are parallel. When they
        ' share an endpoint, both angles are taken with the shared point as the second argument;
        ' if they differ by less than 0.1 the lines overlap. Then line2 is deleted when line1 is
        ' at least as long, or else cut to run from line1's far end to its own far end.
        If ComponentMath.IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then Exit Sub
        If ComponentMath.IsSamePoint(line1pt1, line2pt1) Then '两种线段有一个共同点
            '共点 比较角度 
            Dim Angle1 As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            Dim Angle2 As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(Angle1 - Angle2) < 0.1 Then
                '共线
                Dim D1 As Double = ComponentMath.CalcDistance(line1pt1, line1pt2)
                Dim D2 As Double = ComponentMath.CalcDistance(line2pt1, line2pt2)
                'line2pt1 删除或缩短
                If D1 >= D2 Then
                    DeleteObj(fid)
                Else
                    ' Example: line1 (0,0)-(5,0), line2 (0,0)-(8,0): equal angles, D1 = 5 < D2 =
                    ' 8, so line2 becomes (5,0)-(8,0).
                    EditObj(fid, line1pt2, line2pt2)
                End If
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt1, line2pt2) Then
            '共点 比较角度 
            Dim Angle1 As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            ' Same test with the shared point at line2's second end, so line2's arguments are
            ' swapped to keep the shared point second.
            Dim Angle2 As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(Angle1 - Angle2) < 0.1 Then
                '共线
                Dim D1 As Double = ComponentMath.CalcDistance(line1pt1, line1pt2)
                Dim D2 As Double = ComponentMath.CalcDistance(line2pt1, line2pt2)
                'line2pt1 删除或缩短
                If D1 >= D2 Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt1)
                End If
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt1) Then
            '共点 比较角度 
            Dim Angle1 As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            ' Same test with the shared point at line1's second end; line1's arguments are swapped
            ' instead.
            Dim Angle2 As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(Angle1 - Angle2) < 0.1 Then
                '共线
                Dim D1 As Double = ComponentMath.CalcDistance(line1pt1, line1pt2)
                Dim D2 As Double = ComponentMath.CalcDistance(line2pt1, line2pt2)
                'line2pt1 删除或缩短
                If D1 >= D2 Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt2)
                End If
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt2) Then
            '共点 比较角度 
            Dim Angle1 As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            ' Same test with both lines sharing their second ends, so both angles use the points
            ' in stored order.
            Dim Angle2 As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(Angle1 - Angle2) < 0.1 Then
                '共线
                Dim D1 As Double = ComponentMath.CalcDistance(line1pt1, line1pt2)
                Dim D2 As Double = ComponentMath.CalcDistance(line2pt1, line2pt2)
                'line2pt1 删除或缩短
                If D1 >= D2 Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt1)
                End If
            End If
        Else
            ' No shared endpoint: unless GetPtToLine gives at most 1 for line1pt1 against line2,
            ' the parallel lines are apart and nothing changes.
            Dim Di As Double = ComponentMath.GetPtToLine(line2pt1, line2pt2, line1pt1)
            If Di > 1 Then Exit Sub
            '不共点
            Dim temppt1 As New PointDouble, temppt2 As New PointDouble, temppt As New PointDouble
            ' Feet of the perpendiculars from line1's two ends onto line2; IsBreakLine tests
            ' whether each falls on line2.
            temppt = ComponentMath.NormalLineInterSect(line1pt1, line2pt1, line2pt2)
            temppt2 = ComponentMath.NormalLineInterSect(line1pt2, line2pt1, line2pt2)
            ' Both feet on line2 means line1 lies inside line2, so line2 is split into its two
            ' parts outside line1, each end of line2 paired with its nearer foot. Example: line2
            ' (0,0)-(10,0), line1 (3,0)-(6,0): D1 = 3 < D2 = 6, giving (0,0)-(3,0) and
            ' (10,0)-(6,0).
            If ComponentMath.IsBreakLine(line2pt1, line2pt2, temppt) And ComponentMath.IsBreakLine(line2pt1, line2pt2, temppt2) Then
                Dim D1 As Double = ComponentMath.CalcDistance(temppt, line2pt1)
                Dim D2 As Double = ComponentMath.CalcDistance(temppt2, line2pt1)
                'line2pt1 删除或缩短
                If D1 < D2 Then
                    EditObj(fid, line2pt1, temppt, line2pt2, temppt2)
                Else
                    EditObj(fid, line2pt1, temppt2, line2pt2, temppt)
                End If
                Exit Sub
            End If
            ' One foot on line2 means a partial overlap, and that foot becomes the new end of
            ' line2.
            If ComponentMath.IsBreakLine(line2pt1, line2pt2, temppt) Then
                temppt1 = temppt
            ElseIf ComponentMath.IsBreakLine(line2pt1, line2pt2, temppt2) Then
                temppt1 = temppt2
            Else


                ' Neither foot on line2: if line2pt1 projects onto line1, line2 is taken to lie
                ' inside line1 and is deleted; otherwise it is kept as is.
                temppt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                If ComponentMath.IsBreakLine(line1pt1, line1pt2, temppt) Then
                    DeleteObj(fid)
                End If
                Exit Sub
            End If
            Dim tempPt3 As New PointDouble
            ' The end of line2 kept is the one line1 does not cover: when line2pt1 projects onto
            ' line1, line2pt2 is kept. Example: line2 (0,0)-(10,0), line1 (8,0)-(15,0): temppt1 =
            ' (8,0) and line2pt1 projects outside line1, so line2 becomes (0,0)-(8,0).
            temppt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
            If ComponentMath.IsBreakLine(line1pt1, line1pt2, temppt) Then
                tempPt3 = line2pt2
            Else
                tempPt3 = line2pt1
            End If
            EditObj(fid, tempPt3, temppt1)
        End If

    End Sub
    ''' <summary>
    ''' 添加划线
    ''' </summary>
    ''' <param name="lines"></param>
    ''' <param name="Arcs"></param>
    ''' <remarks></remarks>
    Public Sub AddLineArc(ByVal lines() As LineShape, ByVal Arcs() As ArcShape)
        ' Draws each line, then each arc, with type 0; every call commits before the next, so
        ' later shapes are broken against earlier ones.
        If lines IsNot Nothing Then
            For i As Integer = 0 To lines.Length - 1
                DrawLine(lines(i).Pt1, lines(i).pt2, 0)
            Next
        End If
        If Arcs IsNot Nothing Then
            For i As Integer = 0 To Arcs.Length - 1
                DrawArc(Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, 0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Entry point for a straight line: merge overlaps through YCLLine, split through LineBreak,
    ''' commit through ApendGirder, then reset. YCLLine edits CadObj first, so LineBreak already
    ''' sees the trimmed or deleted lines.
    ''' </summary>
    Public Sub DrawLine(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal type As Integer)
        '划直线的时候需要进行处理
        '1、两点是否代表一条线 如果是就找到已有的线是否存在且平行 如果有就删除 合并
        rPS = New PointDouble() {pt1, pt2}
        YCLLine(rPS(0), rPS(1))
        ' A zero-length line leaves nothing to add, so only the reset runs.
        If ComponentMath.IsSamePoint(rPS(0), rPS(1)) Then
            '已处理完成共用线
            SetInitState()
            Exit Sub
        End If
        LineBreak(type)
        ApendGirder()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Entry point for an arc, with angles in the same convention as MidArcs; unlike DrawLine there
    ''' is no overlap-merging step before ArcBreak.
    ''' </summary>
    Public Sub DrawArc(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)
        rArcs.OriginPt = OriginPt
        rArcs.Radius = Radius
        rArcs.StartAngle = StartAngle
        rArcs.EndAngle = EndAngle
        '划圆弧的时候需要进行处理
        ArcBreak(type)
        ApendGirder()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Writes the buffers back to layer fno. Every entry marked -1 or holding a positive fid
    ''' becomes a new line or arc with a fresh fid and the buffered type, and the originals are
    ''' deleted only after all additions. Every existing shape loaded from the search box is
    ''' recreated even when nothing cut it. A shape cut into several pieces has its fid listed once
    ''' per piece, so DeleteObject is called for it that many times.
    ''' </summary>
    Private Sub ApendGirder()


        Dim Tgrec As New GraphyRec
        Dim i As Integer, i1 As Integer
        '添加线
        If SelectFids IsNot Nothing Then
            If SelectFids.Length > 0 Then
                For i = 0 To SelectFids.Length - 1
                    ' i1 is the index of entry i's endpoint pair in MediPs.
                    i1 = i * 2

                    If SelectFids(i) = 0 Then
                        Continue For
                    End If
                    If SelectFids(i) = -1 Then
                        Tgrec.fid = ProjFid.NextVal
                        ' One GraphyRec is reused for all additions; only fid and type are set per
                        ' piece.
                        Tgrec.type = SelectTypes(i)
                        AddLine(fno, Tgrec, MediPs(i1), MediPs(i1 + 1), 0)
                    ElseIf SelectFids(i) > 0 Then
                        Tgrec.fid = ProjFid.NextVal
                        Tgrec.type = SelectTypes(i)
                        AddLine(fno, Tgrec, MediPs(i1), MediPs(i1 + 1), 0)
                    End If

                Next
                For i = 0 To SelectFids.Length - 1
                    If SelectFids(i) > 0 Then
                        CadObj.DeleteObject(fno, SelectFids(i))
                    End If
                Next
            End If
        End If
        '添加圆弧
        If ArcSelectFids IsNot Nothing Then
            If ArcSelectFids.Length > 0 Then
                For i = 0 To ArcSelectFids.Length - 1
                    If ArcSelectFids(i) = 0 Then
                        Continue For
                    End If
                    If ArcSelectFids(i) = -1 Then
                        Tgrec.fid = ProjFid.NextVal
                        Tgrec.type = ArcSelectTypes(i)
                        AddArc(fno, Tgrec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, 0)
                    ElseIf ArcSelectFids(i) > 0 Then
                        Tgrec.fid = ProjFid.NextVal
                        Tgrec.type = ArcSelectTypes(i)
                        AddArc(fno, Tgrec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, 0)
                    End If
                Next
                For i = 0 To ArcSelectFids.Length - 1
                    If ArcSelectFids(i) > 0 Then
                        CadObj.DeleteObject(fno, ArcSelectFids(i))
                    End If
                Next
            End If

        End If
        Tgrec = Nothing
    End Sub
    ''' <summary>
    ''' Cuts the arc being drawn at the crossings gathered in CrossPS and appends each piece with
    ''' fid -1 through CalNewArcInfo; with no crossings the whole arc is appended as one piece.
    ''' </summary>
    Public Sub NewArcBreak(ByVal type As Integer)
        If CrossPS IsNot Nothing Then
            If CrossPS.Count > 0 Then
                Dim Tps() As PointDouble = Nothing
                Dim i As Integer
                Dim Ps() As PointDouble = New PointDouble(CrossPS.Count - 1) {}
                For i = 0 To CrossPS.Count - 1
                    Ps(i) = CrossPS(i)
                Next
                ' Tps becomes the start point, the interior crossings and the end point, ordered
                ' along the arc by ComminuteNewArc.
                ComminuteNewArc(Ps, Tps)
                Dim IsSmallArc As Boolean = True
                Dim IsLargeArc As Boolean = True
                Dim StartAng As Double = 0
                Dim EndAngng As Double = 0
                If IsLargeArc AndAlso IsSmallArc Then
                    ' Each consecutive pair of points gives one piece, its angles read about the
                    ' arc centre; an end angle below the start gains 360 so the piece runs through
                    ' 0, e.g. 350 to 10 becomes 350 to 370.
                    For i = 0 To Tps.Length - 2
                        StartAng = ComponentMath.GetLineAngle(Tps(i), rArcs.OriginPt)
                        EndAngng = ComponentMath.GetLineAngle(Tps(i + 1), rArcs.OriginPt)
                        If EndAngng < StartAng Then
                            EndAngng = EndAngng + 360
                        End If
                        CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, StartAng, EndAngng, type)
                    Next

                ElseIf IsSmallArc Then
                    For i = 0 To Tps.Length - 3
                        StartAng = ComponentMath.GetLineAngle(Tps(i), rArcs.OriginPt)
                        EndAngng = ComponentMath.GetLineAngle(Tps(i + 1), rArcs.OriginPt)
                        If EndAngng < StartAng Then
                            EndAngng = EndAngng + 360
                        End If
                        CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, StartAng, EndAngng, type)
                    Next
                ElseIf IsLargeArc Then
                    For i = 1 To Tps.Length - 2
                        StartAng = ComponentMath.GetLineAngle(Tps(i), rArcs.OriginPt)
                        EndAngng = ComponentMath.GetLineAngle(Tps(i + 1), rArcs.OriginPt)
                        If EndAngng < StartAng Then
                            EndAngng = EndAngng + 360
                        End If
                        CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, StartAng, EndAngng, type)
                    Next
                Else
                    If Tps.Length = 3 Then
                        Exit Sub
                    End If
                    For i = 1 To Tps.Length - 3
                        StartAng = ComponentMath.GetLineAngle(Tps(i), rArcs.OriginPt)
                        EndAngng = ComponentMath.GetLineAngle(Tps(i + 1), rArcs.OriginPt)
                        If EndAngng < StartAng Then
                            EndAngng = EndAngng + 360
                        End If
                        CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, StartAng, EndAngng, type)
                    Next
                End If

            Else
                CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, type)
            End If
        Else
            CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, type)
        End If
    End Sub

    ''' <summary>
    ''' Splits the line being drawn at the CrossPS points and appends each piece with fid -1 through
    ''' CalNewLineInfo; with no crossings rPS is appended unchanged.
    ''' </summary>
    Public Sub NewLineBreak(ByVal type As Integer)
        If CrossPS IsNot Nothing Then

            If CrossPS.Count > 0 Then
                Dim Temps() As PointDouble
                Temps = rPS
                Dim Tps() As PointDouble = New PointDouble(0) {}
                ' A crossing that matches an endpoint within IsSamePoint's tolerance replaces that
                ' endpoint, so the pieces meet the existing shapes at the computed point; other
                ' crossings are collected between the two ends.
                Tps(0) = rPS(0)

                For i As Integer = 0 To CrossPS.Count - 1
                    If ComponentMath.IsSamePoint(CrossPS(i), rPS(0)) Then
                        Tps(0) = CrossPS(i)
                    ElseIf ComponentMath.IsSamePoint(CrossPS(i), rPS(1)) Then
                        rPS(1) = CrossPS(i)
                    Else
                        ReDim Preserve Tps(Tps.Length)
                        Tps(Tps.Length - 1) = CrossPS(i)
                    End If
                Next
                ReDim Preserve Tps(Tps.Length)
                Tps(Tps.Length - 1) = rPS(1)
                ' Points are ordered by Y when the line is almost vertical (X ends differ by less
                ' than 3) and by X otherwise, so consecutive points are neighbours along the line;
                ' Temps still refers to the endpoint array from before the rebuild below.
                If Math.Abs(Temps(0).X - Temps(1).X) < 3 Then
                    '采用Y从小到大排
                    ComponentMath.MinPointToY(Tps)
                Else

                    ComponentMath.MinPointToX(Tps)
                End If
                ' n points give n - 1 pieces and 2(n - 1) entries. Example: (0,0)-(10,0) with
                ' crossings (7,0) and (4,0) sorts to (0,0),(4,0),(7,0),(10,0) and becomes
                ' (0,0)-(4,0), (4,0)-(7,0), (7,0)-(10,0).
                ReDim rPS((Tps.Length - 1) * 2 - 1)
                For i As Integer = 0 To Tps.Length - 2
                    rPS(i * 2) = Tps(i)
                    rPS(i * 2 + 1) = Tps(i + 1)
                Next
            End If
        End If
        If ComponentMath.IsSamePoint(rPS(0), rPS(1)) Then
            MsgBox("fsd")
        End If
        For i As Integer = 0 To rPS.Length - 1 Step 2
            If ComponentMath.CalcDistance(rPS(i), rPS(i + 1)) = 0 Then Continue For
            CalNewLineInfo(rPS(i), rPS(i + 1), type)
        Next
    End Sub
    ''' <summary>
    ''' Builds Ps as the arc's start point, every crossing not at either end, then the end point. It
    ''' orders the interior points greedily: for each position it swaps in the remaining point with
    ''' the smallest GetTowLinesAngle value about the centre from the point before it. The last
    ''' point stays fixed, and CrossPs itself is not written.
    ''' </summary>
    Public Sub ComminuteNewArc(ByVal CrossPs() As PointDouble, ByRef Ps() As PointDouble)
        Dim MinAng As Double = 1000
        Dim Ang As Double = 0
        Dim minT As New PointDouble
        Dim Tps() As PointDouble = Nothing
        ComponentMath.GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, Tps)
        ReDim Ps(0)
        Ps(0) = Tps(0)
        For i As Integer = 0 To CrossPs.Length - 1
            If ComponentMath.IsSamePoint(CrossPs(i), Tps(0)) Then Continue For
            If ComponentMath.IsSamePoint(CrossPs(i), Tps(1)) Then Continue For
            ReDim Preserve Ps(Ps.Length)
            Ps(Ps.Length - 1) = CrossPs(i)

        Next
        ReDim Preserve Ps(Ps.Length)
        Ps(Ps.Length - 1) = Tps(1)

        MinAng = 1000
        Ang = 0
        minT = New PointDouble
        ' Example with points at 0, 60, 30 and 90 degrees: at i = 0 the point at 30 gives a
        ' smaller angle than 60 and is swapped in, giving 0, 30, 60, 90.
        For i As Integer = 0 To Ps.Length - 3
            MinAng = ComponentMath.GetTowLinesAngle(Ps(i), Ps(i + 1), rArcs.OriginPt)
            For j As Integer = i + 2 To Ps.Length - 2
                Ang = ComponentMath.GetTowLinesAngle(Ps(i), Ps(j), rArcs.OriginPt)
                If Ang < MinAng Then
                    MinAng = Ang
                    minT = Ps(i + 1)
                    Ps(i + 1) = Ps(j)
                    Ps(j) = minT
                End If

            Next
        Next
        '按照角度大小 插入
    End Sub
    ''' <summary>
    ''' By default the buffers hold only the new line marked -1, which is what ApendGirder adds when
    ''' no object lies in the line's bounding box. Otherwise every object in the box is loaded,
    ''' existing lines and arcs are cut at the new line, and the new line is cut last because
    ''' NewLineBreak reads the CrossPS points gathered by the first two steps.
    ''' </summary>
    Public Sub LineBreak(ByVal type As Integer)
        ReDim SelectFids(0), SelectTypes(0)
        ReDim MediPs(1)
        SelectFids(0) = -1
        SelectTypes(0) = type
        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)
        Dim MbrV As New MBRVar
        LayerObjectClass.GetMbrValue(MediPs, MbrV)
        Dim tObjFids() As Integer = Nothing
        CadObj.GetLayerObj(fno, MbrV.XMin, MbrV.YMin, MbrV.XMax, MbrV.YMax, tObjFids, True)

        If tObjFids IsNot Nothing Then
            If tObjFids.Length = 0 Then Exit Sub
            ' With MediPs and MidArcs null, the loaders and CalNewLineInfo reallocate their
            ' aligned fid and type arrays from one entry, dropping the default entry.
            MediPs = Nothing
            MidArcs = Nothing
            For i As Integer = 0 To tObjFids.Length - 1
                Dim tObj As GraphicsBlock = CadObj.GetObjValue(fno, tObjFids(i))
                If tObj Is Nothing Then Continue For
                ' Every object that is not a polyline is handled as an arc.
                If TypeOf tObj Is PolyLineBlock Then
                    GetOldLineInfoByfid(tObjFids(i))
                Else

                    GetOldArcInfoByfid(tObjFids(i))

                End If
            Next

            OldLineBreakByLine()
            OldArcBreakByLine()
            NewLineBreak(type)
        End If

    End Sub
    ''' <summary>
    ''' Arc counterpart of LineBreak: the default buffer holds the new arc alone, and when objects
    ''' lie in its bounding box they are loaded and cut at the new arc, then the new arc is cut at
    ''' the gathered crossings.
    ''' </summary>
    Public Sub ArcBreak(ByVal type As Integer)
        ReDim MidArcs(0)
        ReDim ArcSelectFids(0), ArcSelectTypes(0)
        '线与圆弧打断，圆弧与圆弧打断，对于碰到的情况需要进行调整为两段圆弧
        ArcSelectFids(0) = -1
        ArcSelectTypes(0) = type
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle
        Dim tObjFids() As Integer = Nothing
        Dim MbrV As New MBRVar
        LayerObjectClass.GetMbrValue(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle, MidArcs(0).EndAngle, MbrV)
        CadObj.GetLayerObj(fno, MbrV.XMin, MbrV.YMin, MbrV.XMax, MbrV.YMax, tObjFids, True)
        If tObjFids IsNot Nothing Then
            If tObjFids.Length = 0 Then Exit Sub
            ' Both line and arc buffers are cleared before the loading loop so only loaded shapes
            ' and new pieces remain.
            MediPs = Nothing
            SelectFids = Nothing
            MidArcs = Nothing
            ArcSelectFids = Nothing
            For i As Integer = 0 To tObjFids.Length - 1
                Dim tObj As GraphicsBlock = CadObj.GetObjValue(fno, tObjFids(i))
                If tObj Is Nothing Then Continue For
                If TypeOf tObj Is PolyLineBlock Then
                    GetOldLineInfoByfid(tObjFids(i))
                Else

                    GetOldArcInfoByfid(tObjFids(i))

                End If
            Next

            OldLineBreakByArc()
            OldArcBreakByArc()
            NewArcBreak(type)
        End If


    End Sub

    ''' <summary>
    ''' Cuts each buffered line at its crossings with the arc being drawn and records every
    ''' crossing; VB evaluates the loop bound once, so pieces appended during the loop are not
    ''' revisited.
    ''' </summary>
    Public Sub OldLineBreakByArc()
        If MediPs Is Nothing Then Exit Sub
        Dim Tps() As PointDouble = Nothing
        For i As Integer = 0 To MediPs.Length - 1 Step 2

            ComponentMath.GetArcLineIntersectPt(MediPs(i), MediPs(i + 1), rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, Tps)
            If Tps Is Nothing Then Continue For
            If Tps.Length = 0 Then Continue For
            ' n0 is the buffer size before this line's crossings; once SaveOldLineInfo has split
            ' the line, its part after the first crossing sits in the last pair, so a further
            ' crossing not on the shortened segment i is tried there.
            Dim n0 As Integer = MediPs.Length
            For j As Integer = 0 To Tps.Length - 1
                Dim IsSmallArc As Boolean = True
                Dim IsLargeArc As Boolean = True
                Dim k As Integer = i
                If MediPs.Length > n0 AndAlso Not ComponentMath.IsArcLineBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MediPs(i), MediPs(i + 1), Tps(j)) Then k = MediPs.Length - 2
                If ComponentMath.IsArcLineBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MediPs(k), MediPs(k + 1), Tps(j)) Then
                    '需要打断
                    If ComponentMath.IsSamePoint(MediPs(k), Tps(j)) Then
                        IsSmallArc = False
                    ElseIf ComponentMath.IsSamePoint(MediPs(k + 1), Tps(j)) Then
                        IsLargeArc = False
                    Else
                        IsSmallArc = True
                        IsLargeArc = True
                    End If
                    If IsLargeArc AndAlso IsSmallArc Then
                        SaveOldLineInfo(k, Tps(j))
                        SaveCrossPS(Tps(j))
                    ElseIf IsLargeArc Then
                        MediPs(k) = MediPs(k + 1)
                        MediPs(k + 1) = Tps(j)
                        SaveCrossPS(Tps(j))
                    ElseIf IsSmallArc Then
                        MediPs(k) = MediPs(k)
                        MediPs(k + 1) = Tps(j)


                        SaveCrossPS(Tps(j))
                    End If
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' 直接使用接口 ComponentMath.GetTowArcIntersectPt得到两个圆的交点
    ''' </summary>
    Public Sub OldArcBreakByArc()
        ' Cuts each buffered arc at its crossings with the arc being drawn; crossings at either
        ' end of the existing arc are recorded but cause no split. aPts holds the ends of the arc
        ' as loaded, before any split in this loop.
        If MidArcs Is Nothing Then Exit Sub
        Dim Tps() As PointDouble = Nothing
        For i As Integer = 0 To MidArcs.Length - 1
            ComponentMath.GetTowArcIntersectPt(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle,
                                               MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, Tps)
            If Tps Is Nothing Then Continue For
            Dim aPts() As PointDouble = Nothing
            ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, aPts)
            Dim n0 As Integer = MidArcs.Length
            For j As Integer = 0 To Tps.Length - 1
                Dim k As Integer = i
                ' As for lines, after a split the tail piece is the last arc, so a crossing that
                ' is not on arc i is tried on it.
                If MidArcs.Length > n0 AndAlso Not ComponentMath.IsArcArcBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, Tps(j)) Then k = MidArcs.Length - 1
                If ComponentMath.IsArcArcBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(k).OriginPt, MidArcs(k).Radius, MidArcs(k).StartAngle, MidArcs(k).EndAngle, Tps(j)) Then
                    '需要打断
                    SaveCrossPS(Tps(j))
                    If ComponentMath.IsSamePoint(aPts(0), Tps(j)) Or ComponentMath.IsSamePoint(aPts(1), Tps(j)) Then Continue For
                    SaveOldArcInfo(k, Tps(j))

                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' 处理原有直线与线交点
    ''' </summary>
    Public Sub OldLineBreakByLine()
        ' For each buffered line, finds its crossing with the new line, where IsPtDblNothing
        ' signals none. A crossing at one of its ends is only recorded, while an inner crossing
        ' also splits it through SaveOldLineInfo; two straight segments cross at most once, so one
        ' split per line suffices.
        If MediPs Is Nothing Then Exit Sub
        Dim Tpt As New PointDouble
        For i As Integer = 0 To MediPs.Length - 1 Step 2
            Tpt = ComponentMath.GetTowLineIntersecPt(rPS(0), rPS(1), MediPs(i), MediPs(i + 1))
            If ComponentMath.IsPtDblNothing(Tpt) Then Continue For
            If ComponentMath.IsLineLineBreak(rPS(0), rPS(1), MediPs(i), MediPs(i + 1), Tpt) Then
                If ComponentMath.IsSamePoint(MediPs(i + 1), Tpt) Or ComponentMath.IsSamePoint(MediPs(i), Tpt) Then
                    SaveCrossPS(Tpt)
                Else
                    SaveOldLineInfo(i, Tpt)
                    SaveCrossPS(Tpt)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 处理原有圆弧与线交点
    ''' </summary>
    Public Sub OldArcBreakByLine()
        ' Cuts each buffered arc at its crossings with the new line. A crossing at the arc's end
        ' or start resets that angle to the crossing's angle, and one inside splits the arc
        ' through SaveOldArcInfo; every crossing is recorded for NewLineBreak.
        If MidArcs Is Nothing Then Exit Sub
        Dim Tps() As PointDouble = Nothing
        For i As Integer = 0 To MidArcs.Length - 1
            ComponentMath.GetArcLineIntersectPt(rPS(0), rPS(1), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, Tps)
            If Tps Is Nothing Then Continue For
            Dim n0 As Integer = MidArcs.Length
            For j As Integer = 0 To Tps.Length - 1
                Dim k As Integer = i
                If MidArcs.Length > n0 AndAlso Not ComponentMath.IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), Tps(j)) Then k = MidArcs.Length - 1
                '需要打断
                If ComponentMath.IsArcLineBreak(MidArcs(k).OriginPt, MidArcs(k).Radius, MidArcs(k).StartAngle, MidArcs(k).EndAngle, rPS(0), rPS(1), Tps(j)) Then
                    Dim aPts(1) As PointDouble
                    ComponentMath.GetArcTowPs(MidArcs(k).OriginPt, MidArcs(k).Radius, MidArcs(k).StartAngle, MidArcs(k).EndAngle, aPts)
                    If ComponentMath.IsSamePoint(aPts(1), Tps(j)) Then
                        '点更换头尾点  aPts(0)-Tps(j) 保存
                        MidArcs(k).StartAngle = MidArcs(k).StartAngle
                        MidArcs(k).EndAngle = ComponentMath.GetLineAngle(Tps(j), MidArcs(k).OriginPt)
                        SaveCrossPS(Tps(j))
                    ElseIf ComponentMath.IsSamePoint(aPts(0), Tps(j)) Then
                        MidArcs(k).StartAngle = ComponentMath.GetLineAngle(Tps(j), MidArcs(k).OriginPt)
                        MidArcs(k).EndAngle = MidArcs(k).EndAngle
                        SaveCrossPS(Tps(j))
                    Else
                        SaveOldArcInfo(k, Tps(j))
                        SaveCrossPS(Tps(j))
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Appends one piece of the new line, marked -1; a null MediPs means the buffers were cleared,
    ''' so all three arrays restart at one entry and stay index-aligned.
    ''' </summary>
    Public Sub CalNewLineInfo(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)

        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)
            ReDim Preserve SelectFids(SelectFids.Length)
            ReDim Preserve SelectTypes(SelectTypes.Length)
        End If
        SelectFids(SelectFids.Length - 1) = -1
        SelectTypes(SelectTypes.Length - 1) = type
        MediPs(MediPs.Length - 2) = pt1
        MediPs(MediPs.Length - 1) = pt2
    End Sub
    ''' <summary>
    ''' Appends one piece of the new arc, marked -1, restarting the three aligned arc arrays when
    ''' MidArcs is null.
    ''' </summary>
    Public Sub CalNewArcInfo(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)

        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        End If
        ArcSelectFids(ArcSelectFids.Length - 1) = -1
        ArcSelectTypes(ArcSelectTypes.Length - 1) = type
        MidArcs(MidArcs.Length - 1).OriginPt = OriginPt
        MidArcs(MidArcs.Length - 1).Radius = Radius
        MidArcs(MidArcs.Length - 1).StartAngle = StartAngle
        MidArcs(MidArcs.Length - 1).EndAngle = EndAngle
    End Sub

    ''' <summary>
    ''' 得到原有圆弧的信息
    ''' </summary>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Public Sub GetOldArcInfoByfid(ByVal fid As Integer)

        ' Appends an existing arc with its fid and type, and a record type of -1 excludes the
        ' object. Angles are mapped as 360 - EndAng to 360 - StartAng, matching GirderLines.
        Dim Tgrec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Tgrec)
        If Tgrec.type = -1 Then Exit Sub
        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)

            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)

            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)


        End If

        ArcSelectFids(ArcSelectFids.Length - 1) = fid
        ArcSelectTypes(ArcSelectTypes.Length - 1) = Tgrec.type
        Dim TArc As New ArcBlock
        If CadObj.GetObjValue(TArc, fno, fid) Then
            MidArcs(MidArcs.Length - 1).OriginPt = ComponentMath.GetOriginPtByMbr(TArc.DblMbr)
            MidArcs(MidArcs.Length - 1).Radius = ComponentMath.GetRadiusByMbr(TArc.DblMbr)
            MidArcs(MidArcs.Length - 1).StartAngle = 360 - TArc.EndAng
            MidArcs(MidArcs.Length - 1).EndAngle = 360 - TArc.StartAng
        End If
    End Sub
    ''' <summary>
    ''' 得到原有直线的信息
    ''' </summary>
    ''' <param name="fid"></param>
    ''' <remarks></remarks>
    Public Sub GetOldLineInfoByfid(ByVal fid As Integer)

        ' Appends an existing line with its first two vertices, fid and type; unlike the arc
        ' loader there is no type -1 filter.
        Dim Tgrec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Tgrec)
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)

            ReDim Preserve SelectFids(SelectFids.Length)

            ReDim Preserve SelectTypes(SelectTypes.Length)


        End If

        SelectFids(SelectFids.Length - 1) = fid
        SelectTypes(SelectTypes.Length - 1) = Tgrec.type
        Dim TLine As New PolyLineBlock
        If CadObj.GetObjValue(TLine, fno, fid) Then
            MediPs(MediPs.Length - 2) = TLine.ps(0)
            MediPs(MediPs.Length - 1) = TLine.ps(1)
        End If
    End Sub

    ''' <summary>
    ''' Splits the buffered segment at MediPs index (always even) at Crosspt. The original pair now
    ''' ends at Crosspt, and a new pair from the old end to Crosspt is appended with the fid and
    ''' type found at index / 2. Example: the pair at 2 is (0,0)-(10,0), crossing (4,0): it becomes
    ''' (0,0)-(4,0), and (10,0)-(4,0) is appended under SelectFids(1)'s fid.
    ''' </summary>
    Public Sub SaveOldLineInfo(ByVal index As Integer, ByVal Crosspt As CadLib.PointDouble)


        ReDim Preserve SelectFids(SelectFids.Length)
        ReDim Preserve SelectTypes(SelectTypes.Length)
        ReDim Preserve MediPs(MediPs.Length + 1)
        SelectFids(SelectFids.Length - 1) = SelectFids(CInt(index / 2))
        SelectTypes(SelectTypes.Length - 1) = SelectTypes(CInt(index / 2))
        MediPs(MediPs.Length - 2) = MediPs(index + 1)
        MediPs(MediPs.Length - 1) = Crosspt
        MediPs(index + 1) = Crosspt
    End Sub
    ''' <summary>
    ''' Splits arc index at the angle of Crosspt about its centre: the arc keeps its start and now
    ''' ends at that angle, and a new arc with the same fid and type runs from there to the old end.
    ''' Example: arc 300 to 420 crossed at 30 degrees: 30 becomes 390, the arc becomes 300 to 390,
    ''' and 390 to 420 is appended.
    ''' </summary>
    Public Sub SaveOldArcInfo(ByVal index As Integer, ByVal Crosspt As CadLib.PointDouble)
        Dim tAngle As Double = ComponentMath.GetLineAngle(Crosspt, MidArcs(index).OriginPt)
        ' For an arc whose end passes 360, a crossing angle below the start is lifted by 360 to
        ' lie in the same range.
        If MidArcs(index).EndAngle > 360 Then
            If tAngle < MidArcs(index).StartAngle Then
                tAngle = tAngle + 360
            End If
        End If
        ' A crossing at or past the end angle leaves the arc whole.
        If tAngle >= MidArcs(index).EndAngle Then Exit Sub
        ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
        ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        ReDim Preserve MidArcs(MidArcs.Length)

        ArcSelectFids(ArcSelectFids.Length - 1) = ArcSelectFids(index)
        ArcSelectTypes(ArcSelectTypes.Length - 1) = ArcSelectTypes(index)
        MidArcs(MidArcs.Length - 1).OriginPt = MidArcs(index).OriginPt
        MidArcs(MidArcs.Length - 1).Radius = MidArcs(index).Radius
        MidArcs(MidArcs.Length - 1).StartAngle = tAngle
        MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
        MidArcs(index).EndAngle = tAngle
    End Sub
    ''' <summary>
    ''' Adds a crossing unless one within IsSamePoint's tolerance is already stored, so CrossPS
    ''' holds no near-duplicates.
    ''' </summary>
    Public Sub SaveCrossPS(ByVal CrossPt As CadLib.PointDouble)
        If CrossPsContains(CrossPt) Then Exit Sub
        CrossPS.Add(CrossPt)
    End Sub
    Private Function CrossPsContains(ByVal CPt As CadLib.PointDouble) As Boolean
        For i As Integer = 0 To CrossPS.Count - 1
            If ComponentMath.IsSamePoint(CPt, CrossPS(i)) = True Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns an integer read from the component parameters of Type. It returns 0 for type 0, for
    ''' the class named in the first literal below, on a failed query, or when no rows come back.
    ''' Otherwise it returns the first row's value, except that for the second named class the
    ''' second row's value, when present, is added twice. Example: values 300 and 100 give 300 + 2 ×
    ''' 100 = 500.
    ''' </summary>
    Private Function GetPlyByType(ByVal Type As Integer) As Integer
        If Type = 0 Then Return 0
        Dim ClassName As String = ""
        ClassName = DBOperationClass.GetClassName(Type)
        If ClassName = "栏杆" Then
            Return 0
        End If
        Dim tbs As DataSet = Nothing
        ' The ? placeholder is bound to Type through the parameter added below.
        Dim strSQL As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Type, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSQL, tbs, "构件公共实例图形参数不成功！") = False Then Return 0
        If tbs.Tables(0).Rows.Count = 0 Then Return 0
        Dim Ply As Integer = 0
        If ClassName = "条形基础(桩承台)" Then
            Ply = Ply + CInt(tbs.Tables(0).Rows(0).Item("value"))
            If tbs.Tables(0).Rows.Count > 1 Then Ply = Ply + CInt(tbs.Tables(0).Rows(1).Item("value")) * 2
            Return Ply
        End If
        Return CInt(tbs.Tables(0).Rows(0).Item("value"))
    End Function
End Class
