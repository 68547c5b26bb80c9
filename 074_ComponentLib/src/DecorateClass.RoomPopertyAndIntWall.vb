' Looks up room finish property ids for walls and builds interior wall finish objects for a room.
' It also rebuilds wall outlines for a closure calculation. GetRoomPoperty and GetRoomPoperty1
' query the database for a comma-separated list of candidate ids and return the first one whose
' wall kind, material and insulation conditions fit the caller's wall. CreateIntWall finds the
' walls whose centerline lies inside a room outline and classifies each one. It then passes each
' of the wall's side lines, with the matched id, to CreateRoomLabWall. GetWallCloseData copies
' wall lines and arcs into a GirderBreakClass layer, filling in untyped lines through
' GetTypeByCloseLine, before CalParamNotCheck reads that layer.
Imports System.Data.SqlClient
Imports CadLib
Imports System.Data.SqlServerCe

Imports Func
Partial Public Class DecorateClass
    Inherits BaseComponet
    ''' <summary>
    ''' Returns the first id from the property's reid list that fits the wall, where yfqt is the
    ''' wall kind, yfcz its material and yfjc its insulation text. It returns 0 when the query
    ''' fails, no row comes back or nothing fits. Candidates are checked in list order and the first
    ''' fit wins, so the order of the list decides between several fits.
    ''' </summary>
    Private Function GetRoomPoperty(ByVal type As Integer, ByVal name As String, ByVal yfqt As String, ByVal yfcz As String, ByVal yfjc As String) As Integer
        Dim ds As DataSet = Nothing
        ' The two ? placeholders are filled by position from SqlParameters, so the Add calls below
        ' must stay in this order: item id first, property name second.
        Dim sql As String = "select b.reid from ins_cpt_item a ,pub_cpt_item_property b where a.id=? and a.pub_id=b.pid and b.name=?"
        ' g_db is shared, so parameters left over from the previous query are cleared first.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(sql, ds, "") = False Then
            Return 0
        End If

        ' Only the first row is read; any further matching property rows are ignored.
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Dim data As String = CType(ds.Tables(0).Rows(0).Item("reid"), String)
        ' A reid of "12,15" yields candidates 12 then 15; pieces that are not numeric, such as an
        ' empty piece after a trailing comma, are skipped by the IsNumeric test below.
        Dim arr As String() = data.Split(",")
        Dim i As Integer
        Dim c As New Collection
        For i = 0 To arr.Length - 1
            If IsNumeric(arr(i)) Then
                Dim kind As String = ""
                Dim Qname As String = ""
                Dim Jname As String = ""
                ' GetPubProper fills the candidate's kind, Qname and Jname through its arguments;
                ' below, Qname is compared with the material and Jname with the insulation text,
                ' and an empty value places no condition.
                GetPubProper(CType(arr(i), Integer), kind, Qname, Jname)


                ' A candidate with no kind fits every wall, so it is returned at once even if a
                ' more specific candidate follows it.
                If kind = "" Then
                    Return CType(arr(i), Integer)
                ElseIf kind = "栏板" Then
                    If yfqt = "栏板" Then
                        Return CType(arr(i), Integer)

                    End If
                ElseIf kind = "砼墙" Then
                    ' Concrete candidates need the same wall kind, and an empty Jname accepts
                    ' either insulation state; e.g. yfjc "无保温" against Jname "有保温" skips the
                    ' candidate and the loop moves on.
                    If kind = yfqt Then
                        If Jname = "" Then
                            Return CType(arr(i), Integer)

                        ElseIf Jname = yfjc Then
                            Return CType(arr(i), Integer)
                        End If
                    End If

                ElseIf kind = "砌筑墙" Then
                    If kind = yfqt Then
                        ' Masonry candidates: each non-empty condition must equal the caller's
                        ' value. With Qname empty only insulation is compared, with Jname empty
                        ' only material, and with both set both must match.
                        If Qname = "" And Jname = "" Then
                            Return CType(arr(i), Integer)
                        End If
                        If Qname = "" Then
                            If Jname = yfjc Then
                                Return CType(arr(i), Integer)
                            End If

                        ElseIf Jname = "" Then
                            If Qname = yfcz Then
                                Return CType(arr(i), Integer)
                            End If
                        ElseIf Qname = yfcz And Jname = yfjc Then
                            Return CType(arr(i), Integer)
                        End If
                    End If

                End If
            End If

        Next
        If c.Count > 0 Then
            Return CType(c(1), Integer)
        End If
        ' Reached when no candidate fits.
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup and matching as GetRoomPoperty, except that an empty wall kind takes the first
    ''' numeric id without reading its properties.
    ''' </summary>
    Private Function GetRoomPoperty1(ByVal type As Integer, ByVal name As String, ByVal yfqt As String, ByVal yfcz As String, ByVal yfjc As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select b.reid from ins_cpt_item a ,pub_cpt_item_property b where a.id=? and a.pub_id=b.pid and b.name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(sql, ds, "") = False Then
            Return 0
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Dim data As String = CType(ds.Tables(0).Rows(0).Item("reid"), String)
        Dim arr As String() = data.Split(",")
        Dim i As Integer
        Dim c As New Collection
        For i = 0 To arr.Length - 1
            If IsNumeric(arr(i)) Then
                ' With no wall kind to match, the first numeric candidate wins; e.g. "x,7,9"
                ' returns 7.
                If yfqt = "" Then
                    Return CType(arr(i), Integer)
                End If
                Dim kind As String = ""
                Dim Qname As String = ""
                Dim Jname As String = ""
                GetPubProper(CType(arr(i), Integer), kind, Qname, Jname)


                If kind = "" Then
                    Return CType(arr(i), Integer)
                ElseIf kind = "栏板" Then
                    If yfqt = "栏板" Then
                        Return CType(arr(i), Integer)

                    End If
                ElseIf kind = "砼墙" Then
                    If kind = yfqt Then
                        If Jname = "" Then
                            Return CType(arr(i), Integer)

                        ElseIf Jname = yfjc Then
                            Return CType(arr(i), Integer)
                        End If
                    End If

                ElseIf kind = "砌筑墙" Then
                    If kind = yfqt Then
                        If Qname = "" And Jname = "" Then
                            Return CType(arr(i), Integer)
                        End If
                        If Qname = "" Then
                            If Jname = yfjc Then
                                Return CType(arr(i), Integer)
                            End If

                        ElseIf Jname = "" Then
                            If Qname = yfcz Then
                                Return CType(arr(i), Integer)
                            End If
                        ElseIf Qname = yfcz And Jname = yfjc Then
                            Return CType(arr(i), Integer)
                        End If
                    End If

                End If
            End If

        Next
        If c.Count > 0 Then
            Return CType(c(1), Integer)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Rebuilds the wall layout on the GirderBreakClass target layer, then lets clo compute its
    ''' parameters from that layer, so all drawing must finish before CalParamNotCheck runs.
    ''' </summary>
    Public Sub GetWallCloseData(ByRef clo As CloseClass)
        Dim gir As New GirderBreakClass
        gir.CadObj = CadObj
        ' gir.fno is the target layer; CalParamNotCheck at the end reads the same layer number.
        gir.fno = GetRealCNO(BaseComponet.TCNO)
        Dim fids() As Integer = Nothing
        Dim qcno As Integer = GetRealCNO(WallClass.QCNO)
        ' Wall lines are read from the layer after the real wall layer; the layer after that is
        ' handled in the second pass below.
        qcno = qcno + 1
        CadObj.GetAllObjs(qcno, fids)
        If fids IsNot Nothing Then
            For Each fid As Integer In fids
                Dim rec As New GraphyRec
                Dim blk As GraphicsBlock = CadObj.GetObjValue(qcno, fid, rec)
                If blk Is Nothing Then
                    Continue For
                End If
                Dim walltype As Integer = 0
                ' A type of -1 marks an untyped line, whose type is borrowed from a connected
                ' line.
                If rec.type = -1 Then
                    walltype = GetTypeByCloseLine(qcno, fid)
                Else
                    walltype = rec.type
                End If


                If TypeOf blk Is PolyLineBlock Then

                    Dim StartPt As New CadLib.PointDouble
                    Dim EndPt As New CadLib.PointDouble


                    blk.GetBegEndPoint(StartPt, EndPt)
                    gir.DrawLine(StartPt, EndPt, walltype)

                ElseIf TypeOf blk Is ArcBlock Then
                    ' The arc's centre and radius are derived from its bounding rectangle.
                    Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(blk.DblMbr)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(blk.DblMbr)

                    ' Angles are mirrored as 360 minus the angle, which reverses their direction,
                    ' so the end angle is passed first; e.g. StartAng 30 and EndAng 90 give 330
                    ' and 270, drawn from 270 to 330.
                    Dim endang As Double = 360 - CType(blk, ArcBlock).EndAng
                    Dim startang As Double = 360 - CType(blk, ArcBlock).StartAng
                    gir.DrawArc(pt, r, endang, startang, walltype)
                End If
            Next
        End If

        fids = Nothing
        ' Second pass: every object on the following layer is handed to GirderLines by layer and
        ' id.
        qcno = qcno + 1
        CadObj.GetAllObjs(qcno, fids)
        If fids IsNot Nothing Then
            For i As Integer = 0 To fids.Length - 1

                gir.GirderLines(qcno, fids(i))
            Next
        End If


        clo.CalParamNotCheck(CadObj, gir.fno)

    End Sub
    ''' <summary>
    ''' Returns the line's own type if it is set. Otherwise it returns the type of the first typed
    ''' neighbour that shares an endpoint, searched first on the same layer within the line's
    ''' bounding rectangle and then on the next layer. It returns 0 when nothing connects.
    ''' </summary>
    Private Function GetTypeByCloseLine(ByVal fno As Integer, ByVal fid As Integer) As Integer

        Dim sp As New CadLib.PointDouble
        Dim ep As New CadLib.PointDouble
        Dim type As Integer
        Dim rec As New CadLib.GraphyRec
        Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If rec.type <> -1 Then
            Return rec.type
        End If

        blk.GetBegEndPoint(sp, ep)
        Dim mbr As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(blk, mbr)
        Dim sp1 As New PointDouble
        Dim ep1 As New PointDouble
        Dim fids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, fno, fids)

        If fids IsNot Nothing Then

            For i As Integer = 0 To fids.Length - 1
                ' The line lies inside its own rectangle, so it is skipped here.
                If fids(i) = fid Then
                    Continue For
                End If
                blk = CadObj.GetObjValue(fno, fids(i), rec)
                ' Neighbours of type -1 or 0 carry no usable type; a match on any of the four
                ' start/end pairings decides.
                If rec.type <> -1 AndAlso rec.type <> 0 Then
                    blk.GetBegEndPoint(sp1, ep1)
                    If ComponentMath.IsSamePoint(sp, sp1) Or ComponentMath.IsSamePoint(sp, ep1) Or ComponentMath.IsSamePoint(ep, sp1) Or ComponentMath.IsSamePoint(ep, ep1) Then
                        Return rec.type
                    End If
                End If
            Next

        End If

        fids = Nothing
        ' The next layer is searched with the same rectangle, and here only type 0 is excluded.
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, fno + 1, fids)
        If fids IsNot Nothing Then


            For i As Integer = 0 To fids.Length - 1

                blk = CadObj.GetObjValue(fno + 1, fids(i), rec)


                If rec.type <> 0 Then
                    blk.GetBegEndPoint(sp1, ep1)
                    If ComponentMath.IsSamePoint(sp, sp1) Or ComponentMath.IsSamePoint(sp, ep1) Or ComponentMath.IsSamePoint(ep, sp1) Or ComponentMath.IsSamePoint(ep, ep1) Then
                        Return rec.type
                    End If
                End If
            Next

        End If

        ' type is never assigned, so this returns 0.
        Return type
    End Function
    ''' <summary>
    ''' Returns the 材质 property of the wall's type, which CreateIntWall passes as the material for
    ''' the masonry lookup; an id of -1 gives an empty string.
    ''' </summary>
    Public Function GetZWallCZ(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As String
        If fid = -1 Then

            Return ""
        End If
        Dim type As Integer = 0
        Dim rec As New GraphyRec
        cadobj.GetRecByfid(fno, fid, rec)

        type = rec.type


        ' The drawing record's type is mapped to its public id before the property is read.
        Dim pubid As Integer = DBOperationClass.GetPubId(type)

        Return GetPubProperParam(pubid, "材质")
    End Function
    ''' <summary>
    ''' Returns True when the point computed from the segments ps(1)-ps(2) and ps(2)-ps(3) lies
    ''' inside the outline drawn through all of ps. ps therefore needs at least three UserPoints,
    ''' and both object lookups use the layer of ps(1).
    ''' </summary>
    Private Function IsInt(ByVal CadObj As CadCore, ByVal ps As Collection) As Boolean
        Dim fno As Integer
        Dim fid As Integer
        Dim blk1 As GraphicsBlock = Nothing
        Dim blk2 As GraphicsBlock = Nothing
        Dim ang1 As Double, ang2 As Double
        Dim ctr1 As New PointDouble
        Dim r1 As Double
        Dim ctr2 As New PointDouble
        Dim r2 As Double
        Dim sp1 As New PointDouble
        Dim ep1 As New PointDouble
        Dim sp2 As New PointDouble
        Dim ep2 As New PointDouble
        Dim r As Boolean
        Dim path2 As New Drawing2D.GraphicsPath
        LayerObjectClass.PsTransPath(CadObj, ps, path2)
        fno = CType(ps(1), UserPoint).fno
        blk1 = Nothing
        blk2 = Nothing
        Dim rec As New GraphyRec

        fid = CType(ps(2), UserPoint).fid
        ' A segment's fid is stored on its end point. A fid of -1 or a polyline gives a straight
        ' segment between the two points; any other object gives an arc on that object's circle.
        If fid = -1 Then
            blk1 = LayerObjectClass.ConstructGraphy(CType(ps(1), UserPoint).Pt, CType(ps(2), UserPoint).Pt)

        Else
            blk1 = CadObj.GetObjValue(fno, fid)
            If TypeOf blk1 Is PolyLineBlock Then
                blk1 = LayerObjectClass.ConstructGraphy(CType(ps(1), UserPoint).Pt, CType(ps(2), UserPoint).Pt)

            Else
                sp1 = CType(ps(1), UserPoint).Pt
                ep1 = CType(ps(2), UserPoint).Pt
                ctr1 = ComponentMath.GetOriginPtByMbr(blk1.DblMbr)
                r1 = ComponentMath.GetRadiusByMbr(blk1.DblMbr)
                ang1 = 0
                ang2 = 0
                ' The arc is rebuilt from the rectangle's centre and radius and the angles at sp1
                ' and ep1, so only the part between the two outline points is used.
                LayerObjectClass.GetBegEndPtAngle(sp1, ep1, CType(blk1, ArcBlock), ang1, ang2)
                blk1 = LayerObjectClass.ConstructGraphy(ctr1, r1, ang1, ang2)

            End If
        End If


        ' span1 and span2 are both 10, and each is passed with its segment to the point
        ' computations below.
        Dim span1 As Double = 10

        fid = CType(ps(3), UserPoint).fid
        If fid = -1 Then
            blk2 = LayerObjectClass.ConstructGraphy(CType(ps(2), UserPoint).Pt, CType(ps(3), UserPoint).Pt)
        Else
            blk2 = CadObj.GetObjValue(fno, fid)
            If TypeOf blk2 Is PolyLineBlock Then
                blk2 = LayerObjectClass.ConstructGraphy(CType(ps(2), UserPoint).Pt, CType(ps(3), UserPoint).Pt)
            Else

                sp2 = CType(ps(2), UserPoint).Pt
                ep2 = CType(ps(3), UserPoint).Pt
                ctr2 = ComponentMath.GetOriginPtByMbr(blk2.DblMbr)
                r2 = ComponentMath.GetRadiusByMbr(blk2.DblMbr)
                ang1 = ComponentMath.GetTowLinesAngle(sp2, ep2, ctr2)
                ang1 = 0
                ang2 = 0
                LayerObjectClass.GetBegEndPtAngle(sp2, ep2, CType(blk2, ArcBlock), ang1, ang2)
                blk2 = LayerObjectClass.ConstructGraphy(ctr2, r2, ang1, ang2)

            End If
        End If

        Dim span2 As Double = 10

        ' If the first call yields no point, GetPs is used instead and its first point is taken.
        Dim pt As PointDouble = LayerObjectClass.GetTowGraphyIntOutPt(blk1, span1, blk2, span2)
        If ComponentMath.IsPtDblNothing(pt) Then
            Dim pt1() As PointDouble = Nothing
            LayerObjectClass.GetPs(blk1, span1, blk2, span2, pt1)
            pt = pt1(0)

        End If
        ' The point is converted to a Point and tested against the filled outline.
        If path2.IsVisible(ComponentMath.PointDblToPoint(pt)) Then
            r = True
        Else
            r = False
        End If
        ' The GraphicsPath holds unmanaged resources and is disposed before returning.
        path2.Dispose()

        Return r
    End Function
    
    ''' <summary>
    ''' Creates interior wall finish objects for room roomfid: each wall whose line has both ends
    ''' inside midps gets one object per side line, using the id chosen for item type through its
    ''' 内墙面 property. paperid selects the drawing whose wall layer is searched.
    ''' </summary>
    Private Sub CreateIntWall(ByVal midps As Collection, ByVal type As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        Dim ulb As UnionBlock = Nothing
        LayerObjectClass.PsTransToUnion(CadObj, midps, ulb)

        Dim path As New Drawing2D.GraphicsPath
        LayerObjectClass.PsTransPath(CadObj, midps, path)
        Dim village As Integer = 0


        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(ulb, mbr)
        Dim qcno As Integer = GetRealCNO(paperid, WallClass.QCNO)

        Dim qfids() As Integer = Nothing
        ' Objects in the room's bounding rectangle are gathered from the wall layer and the next
        ' layer, then merged into one id list by Getfids.
        CadObj.GetLayerObj(qcno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, qfids, True)


        Dim sfids() As Integer = Nothing
        CadObj.GetLayerObj(qcno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, sfids, True)
        Dim fids() As Integer = Nothing
        ComponentMath.Getfids(qfids, sfids, fids)
        ' With no wall in range, the path is disposed and nothing is created.
        If fids Is Nothing Then
            path.Dispose()
            Return
        End If
        Dim sp As New CadLib.PointDouble
        Dim ep As New CadLib.PointDouble
        For Each fid As Integer In fids
            Dim rec As New GraphyRec
            ' An id from the merged list may belong to either layer, so the wall layer is tried
            ' first and then the next one.
            Dim blk As GraphicsBlock = CadObj.GetObjValue(qcno, fid, rec)
            If blk Is Nothing Then
                blk = CadObj.GetObjValue(qcno + 1, fid, rec)
                If blk Is Nothing Then
                    Continue For
                End If
            End If
            blk.GetBegEndPoint(sp, ep)
            ' Only walls with both ends inside the outline count; a wall crossing the boundary is
            ' skipped.
            If path.IsVisible(CType(sp.X, Single), CType(sp.Y, Single)) AndAlso path.IsVisible(CType(ep.X, Single), CType(ep.Y, Single)) Then
                Dim yfqt As String = GetWallType(blk, rec.type)
                ' Concrete walls: each side line, stored under the same id on the two layers after
                ' the wall layer, is matched using its own insulation state.
                If yfqt = "砼墙" Then

                    Dim blks(0 To 1) As GraphicsBlock
                    blks(0) = CadObj.GetObjValue(qcno + 1, fid)
                    blks(1) = CadObj.GetObjValue(qcno + 2, fid)
                    Dim tblk As GraphicsBlock
                    For Each tblk In blks
                        If tblk Is Nothing Then
                            Continue For
                        End If
                        ' Side lines that are missing, or for which IsLineCoincide is True, get no
                        ' finish.
                        If IsLineCoincide(tblk) = True Then
                            Continue For
                        End If
                        If IsHaveBaoWen(CadObj.CurPaper, tblk) Then
                            village = GetRoomPoperty(type, "内墙面", yfqt, "", "有保温")
                            If village <> 0 Then
                                ' The matched id is passed negated, e.g. 15 becomes -15.
                                CreateRoomLabWall(path, tblk, 0 - village, roomfid, CadObj.CurPaper)
                            End If

                        Else
                            village = GetRoomPoperty(type, "内墙面", yfqt, "", "无保温")
                            If village <> 0 Then
                                CreateRoomLabWall(path, tblk, 0 - village, roomfid, CadObj.CurPaper)

                            End If

                        End If

                    Next

                ElseIf yfqt = "砖墙" Then
                    ' Brick walls are looked up as 砌筑墙 with the wall's material, so material and
                    ' insulation both take part in the match.
                    Dim yfcz As String = GetZWallCZ(CadObj, qcno, fid)
                    Dim blks(0 To 1) As GraphicsBlock
                    blks(0) = CadObj.GetObjValue(qcno + 1, fid)
                    blks(1) = CadObj.GetObjValue(qcno + 2, fid)
                    Dim tblk As GraphicsBlock
                    For Each tblk In blks
                        If tblk Is Nothing Then
                            Continue For
                        End If
                        If IsLineCoincide(tblk) = True Then
                            Continue For
                        End If
                        If IsHaveBaoWen(CadObj.CurPaper, tblk) Then
                            village = GetRoomPoperty(type, "内墙面", "砌筑墙", yfcz, "有保温")
                            If village <> 0 Then
                                CreateRoomLabWall(path, tblk, 0 - village, roomfid, CadObj.CurPaper)

                            End If

                        Else
                            village = GetRoomPoperty(type, "内墙面", "砌筑墙", yfcz, "无保温")
                            If village <> 0 Then
                                CreateRoomLabWall(path, tblk, 0 - village, roomfid, CadObj.CurPaper)


                            End If
                        End If

                    Next

                ElseIf yfqt = "栏板" Then
                    ' Parapets ignore material and insulation; if no id fits, the whole wall is
                    ' skipped before its side lines are read.
                    village = GetRoomPoperty(type, "内墙面", yfqt, "", "")
                    If village = 0 Then
                        Continue For
                    End If
                    Dim blks(0 To 1) As GraphicsBlock
                    blks(0) = CadObj.GetObjValue(qcno + 1, fid)
                    blks(1) = CadObj.GetObjValue(qcno + 2, fid)
                    Dim tblk As GraphicsBlock
                    For Each tblk In blks
                        If tblk Is Nothing Then
                            Continue For
                        End If
                        If IsLineCoincide(tblk) = True Then
                            Continue For
                        End If
                        ' The lookup repeats with the same arguments, so each side gets the same
                        ' id as the check above.
                        village = GetRoomPoperty(type, "内墙面", yfqt, "", "")
                        CreateRoomLabWall(path, tblk, 0 - village, roomfid, CadObj.CurPaper)
                    Next


                End If

            End If

        Next

        ' The path is disposed once all walls have been processed.
        path.Dispose()
    End Sub


End Class
