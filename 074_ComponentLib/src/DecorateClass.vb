' Maintains room finish decorations in a CAD drawing: it deletes components and adds or removes
' floor, ceiling, interior-wall and skirting finishes for every room of a given type. Each
' component is stored under one fid across three consecutive layer numbers (CNO, CNO+1, CNO+2), so
' deletions clear all three, and the label lines drawn here go to CNO+1. Decoration records carry
' the negated decoration pubtype in their type field, and UpdateDeleteRoom matches on that value.
' Both update routines store the given CadCore in CadObj, walk the room/decoration pubid pairs
' from DBOperationClass.GetTypebyPubId, and repaint once at the end.
Imports Func
Imports CadLib
Imports System.Drawing.Drawing2D

Partial Public Class DecorateClass : Inherits BaseComponet
    ''' <summary>
    ''' Base decoration class number. GetRealCNO turns it into an actual layer number, and ZSLABCNO
    ''' and ZSFCNO are the next two values.
    ''' </summary>
    Public Shared ZSCNO As Integer = 601
    Public Shared ZSLABCNO As Integer = 602
    Public Shared ZSFCNO As Integer = 603
    ''' <summary>
    ''' Per-instance layer numbers, resolved from the shared class numbers when the object is
    ''' constructed.
    ''' </summary>
    Public RealZSCNO As Integer = GetRealCNO(ZSCNO)
    Public RealZSLabCNO As Integer = GetRealCNO(ZSLABCNO)
    Public RealZSFCNO As Integer = GetRealCNO(ZSFCNO)

    ''' <summary>
    ''' VB array bounds are upper indexes, so these buffers hold 8, 9, 9 and 4 points.
    ''' </summary>
    Public RoomLablePs(7) As PointDouble
    ''' <summary>
    ''' FloorGroundLablePs, CeilingLablePs and IntWallLabPs are reused buffers. UpdateAddRoom sets
    ''' one through GetFloorGroundLablePs, GetCeilingLablePs or GetWallLabPs and passes it straight
    ''' to AddLines, so each buffer only reflects the latest label.
    ''' </summary>
    Public FloorGroundLablePs(8) As PointDouble
    Public CeilingLablePs(8) As PointDouble
    Public IntWallLabPs(3) As PointDouble
    Public clo As New CloseClass
    ''' <summary>
    ''' Wall-layer number. Inside Delete, the parameter of the same name hides it.
    ''' </summary>
    Public fno As Integer = GetRealCNO(WallClass.QCNO)

    Public PenCodes() As Integer = Nothing

    Public Overrides Sub Init()
    End Sub
    ''' <summary>
    ''' Deletes the component with this fid from fno and its two companion layers. It returns False
    ''' when the object is absent or uses pen code 15 or 16, which this method refuses to delete.
    ''' The record type selects any extra cleanup: a negative type is a decoration and only the
    ''' three layers are cleared; a roof first removes the objects tied to it; a room first removes
    ''' its decoration components through DelRoomCpt.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim g As New GraphyRec, obj As GraphicsBlock
        obj = CadObj.GetObjValue(fno, fid, g)
        If obj Is Nothing Then Return False
        If obj.PenCode = 15 Or obj.PenCode = 16 Then Return False
        ' Decorations are recognised by their negative type before any class name is looked up.
        If g.type < 0 Then
            '删除装修对象
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        ElseIf DBOperationClass.GetClassName(g.type) = "屋面" Then '删除屋面
            Dim ofid() As Integer
            Dim mbr As MBRVar
            Dim obj1 As GraphicsBlock

            obj1 = CadObj.GetObjValue(fno, fid)
            If obj1 Is Nothing Then Return False
            mbr = New MBRVar
            LayerObjectClass.GetMbrValue(obj1, mbr)
            ofid = Nothing
            ' Candidates come from the roof's bounding rectangle on layer fno. The status check
            ' below keeps only those whose status equals the roof fid.
            LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, fno, ofid)
            If ofid Is Nothing Then Return False
            For p As Integer = 0 To ofid.Length - 1
                ' g is overwritten here, so after the loop it no longer holds the roof's own
                ' record. Only its status is read.
                CadObj.GetRecByfid(fno, ofid(p), g)
                If g.status = fid Then
                    CadObj.DeleteObject(fno, ofid(p))
                    ' Roof members are cleared from fno and fno+2 only.
                    CadObj.DeleteObject(fno + 2, ofid(p))
                End If
            Next
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        ElseIf DBOperationClass.GetClassName(g.type) = "房间" Then '删除房间
            DelRoomCpt(fno, fid)
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        Else '删除普通构件对象
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno + 1, fid)
            CadObj.DeleteObject(fno + 2, fid)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Deletes each decoration component that GetRoomCptFid reports for room rfid from all three
    ''' decoration layers of the paper that owns fno. It does nothing when the room has none.
    ''' </summary>
    Private Sub DelRoomCpt(ByVal fno As Integer, ByVal rfid As Integer)
        Dim RoomCptFids() As Integer = Nothing
        Dim paperid As Integer
        Call GetRoomCptFid(CadObj, fno, rfid, RoomCptFids)
        If RoomCptFids Is Nothing Then Exit Sub
        paperid = LayerObjectClass.GetPaperIdByFno(fno)
        For i As Integer = 0 To RoomCptFids.Length - 1
            CadObj.DeleteObject(GetRealCNO(paperid, ZSCNO), RoomCptFids(i))
            CadObj.DeleteObject(GetRealCNO(paperid, ZSCNO) + 1, RoomCptFids(i))
            CadObj.DeleteObject(GetRealCNO(paperid, ZSCNO) + 2, RoomCptFids(i))
        Next
    End Sub

    ''' <summary>
    ''' Removes decoration decopubtype from every room of pubtype roompubtype. DecoPubids(i) selects
    ''' the decoration layer CNO that is searched for rooms of type RoomPubids(i). For each room,
    ''' every component from GetRoomCptFid whose type is zero or negative with magnitude decopubtype
    ''' is deleted from CNO, CNO+1 and CNO+2. For example, decopubtype 12 matches type -12 but not
    ''' 12 or -13.
    ''' </summary>
    Sub UpdateDeleteRoom(ByVal theCadObj As CadCore, ByVal roompubtype As Integer, ByVal decopubtype As Integer)
        Dim DecoPubids() As Integer = Nothing
        Dim RoomPubids() As Integer = Nothing
        Dim CNO As Integer
        CadObj = theCadObj
        DBOperationClass.GetTypebyPubId(roompubtype, DecoPubids, RoomPubids)
        ' Only RoomPubids is checked. DecoPubids is indexed with the same i, so it must be at
        ' least as long.
        If RoomPubids Is Nothing Then Exit Sub
        For i As Integer = 0 To RoomPubids.Length - 1
            CNO = GetRealCNO(DecoPubids(i), ZSCNO)
            Dim fids() As Integer = Nothing
            GetFidsByType(CNO, CadObj, RoomPubids(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then Continue For
            Dim roomobj As GraphicsBlock = Nothing

            For j As Integer = 0 To fids.Length - 1
                Dim dfids() As Integer = Nothing
                GetRoomCptFid(CadObj, CNO, fids(j), dfids)
                If dfids Is Nothing Then Continue For
                Dim decoobj As GraphicsBlock = Nothing
                Dim gv As New GraphyRec
                For k As Integer = 0 To dfids.Length - 1
                    decoobj = CadObj.GetObjValue(CNO, dfids(k), gv)
                    ' gv was filled by GetObjValue for this fid. Type 0 also passes the sign test,
                    ' but it then matches only when decopubtype is 0.
                    If gv.type <= 0 AndAlso Math.Abs(gv.type) = decopubtype Then
                        CadObj.DeleteObject(CNO, dfids(k))
                        CadObj.DeleteObject(CNO + 1, dfids(k))
                        CadObj.DeleteObject(CNO + 2, dfids(k))
                    End If
                Next
            Next
        Next
        ' Redraws once, after all rooms have been processed.
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Adds decoration decopubtype to every room of pubtype roompubtype and branches on the
    ''' decoration's class name. Floors and ceilings reuse the room outline, interior wall finishes
    ''' are created per room member against qualifying walls, and skirting is rebuilt per room
    ''' member. Objects already on CNO inside each room's bounding rectangle are gathered first so
    ''' that existing decorations, recognised by the layer pen PenCode, can be reused or replaced.
    ''' </summary>
    Sub UpdateAddRoom(ByVal theCadObj As CadCore, ByVal roompubtype As Integer, ByVal decopubtype As Integer)
        Dim DecoPubids() As Integer = Nothing
        Dim RoomPubids() As Integer = Nothing
        Dim decotype As String
        Dim CNO As Integer
        Dim PenCode As Integer
        CadObj = theCadObj
        DBOperationClass.GetTypebyPubId(roompubtype, DecoPubids, RoomPubids)
        decotype = DBOperationClass.GetClassNameByPubid(decopubtype)
        PenCode = DBOperationClass.GetLayPenCode(decotype)
        ' The class name and pen code are looked up before this check, so they are read even when
        ' no room type matches.
        If RoomPubids Is Nothing Then Exit Sub
        For i As Integer = 0 To RoomPubids.Length - 1
            CNO = GetRealCNO(DecoPubids(i), ZSCNO)
            Dim fids() As Integer = Nothing
            GetFidsByType(CNO, CadObj, RoomPubids(i), fids)
            If fids Is Nothing OrElse fids.Length = 0 Then Continue For
            Dim roomobj As GraphicsBlock = Nothing
            Dim rg As GraphyRec
            Dim mbr As MBRVar
            For j As Integer = 0 To fids.Length - 1
                Dim rec As New GraphyRec
                roomobj = CadObj.GetObjValue(CNO, fids(j), rec)
                If roomobj Is Nothing Then Continue For
                mbr = New MBRVar
                LayerObjectClass.GetMbrValue(roomobj, mbr)

                Dim onobjfids() As Integer = Nothing
                LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, CNO, onobjfids)

                ' A floor or ceiling finish is the room's own outline. If an object with the
                ' decoration pen and the same geometry already exists, it is retagged; otherwise a
                ' new finish is added.
                If decotype = "楼地面" Or decotype = "天棚" Then '创建楼地板，天棚
                    Dim obj As GraphicsBlock = Nothing
                    rg = New GraphyRec
                    Dim k As Integer = 0
                    ' Exit For leaves k at the match, and rg then holds that object's record. If
                    ' nothing matches, the loop ends with k equal to onobjfids.Length, which the
                    ' test below relies on.
                    For k = 0 To onobjfids.Length - 1
                        obj = CadObj.GetObjValue(CNO, onobjfids(k), rg)
                        If obj.PenCode = PenCode AndAlso LayerObjectClass.IsSameGraphy(obj, roomobj) Then Exit For
                    Next
                    If k < onobjfids.Length Then
                        rg.type = -decopubtype
                        ' Only the type changes. The CNO+1 object with the same fid receives the
                        ' same record.
                        EditGraphy(obj, CNO, onobjfids(k), rg)
                        obj = CadObj.GetObjValue(CNO + 1, onobjfids(k))
                        EditGraphy(obj, CNO + 1, onobjfids(k), rg)
                    Else
                        ' A new layer-parameter entry supplies status and ProjFid.NextVal supplies
                        ' the fid. caption stores the room fid, tying the finish to its room.
                        Dim status As Integer = LayParamClass.ApendLayParam()
                        rg.status = status
                        rg.fid = ProjFid.NextVal
                        rg.caption = fids(j)
                        rg.type = -decopubtype
                        ' roomobj itself gets the decoration pen and is added as the finish
                        ' geometry.
                        roomobj.PenCode = PenCode
                        AddGraphy(roomobj, CNO, rg)
                        Dim lp As PointDouble = GetLabLoction(roomobj)
                        ' The two finishes use different offsets below the room's label point.
                        ' With a label point at Y 1000, the floor label starts at 810 and the
                        ' ceiling label at 660.
                        If decotype = "楼地面" Then
                            lp.Y -= 190
                            GetFloorGroundLablePs(lp)
                            AddLines(CNO + 1, rg, CadObj, FloorGroundLablePs, PenCode, 0)
                        Else
                            lp.Y -= 340
                            GetCeilingLablePs(lp)
                            AddLines(CNO + 1, rg, CadObj, CeilingLablePs, PenCode, 0)
                        End If
                    End If
                ElseIf decotype = "内墙面" Then '创建内墙面
                    Dim yfqt As String = "", yfcz As String = "", yfjc As String = ""
                    ' Three filters come from the decoration's properties: yfqt is compared with
                    ' the wall type, yfcz with the value from GetZWallCZ, and yfjc with the
                    ' IsHaveBaoWen result.
                    Call GetIntWallInfo(decopubtype, yfqt, yfcz, yfjc)
                    Dim rec1 As New GraphyRec
                    Dim col As New Microsoft.VisualBasic.Collection
                    ' Only rooms stored as a UnionBlock receive wall finishes.
                    If TypeOf roomobj Is UnionBlock Then
                        '提取多重线的房间构件
                        Dim rwall As GraphicsBlock = Nothing
                        For k As Integer = 0 To onobjfids.Length - 1
                            rwall = CadObj.GetObjValue(CNO, onobjfids(k), rec1)
                            ' Existing objects with the decoration pen, or the next pen code, add
                            ' the parts of the room path they cover to col.
                            If rwall.PenCode = PenCode OrElse rwall.PenCode = PenCode + 1 Then
                                Dim objs() As GraphicsBlock = Nothing
                                OverlayClass.GetOnObjPath(roomobj, rwall, objs)
                                If Not objs Is Nothing Then
                                    For c As Integer = 0 To objs.Length - 1
                                        col.Add(objs(c))
                                    Next
                                End If
                            End If
                        Next
                        '去掉重复图元
                        Dim dCol As New Microsoft.VisualBasic.Collection
                        ' Collections are 1-based. When the inner loop finds no equal item it ends
                        ' with l = col.Count + 1, so only room members not already covered go into
                        ' dCol. With col empty, l starts at 1, which is greater than 0, and every
                        ' member is kept.
                        For k As Integer = 1 To CType(roomobj, UnionBlock).data.Count
                            Dim gb As GraphicsBlock = CType(roomobj, UnionBlock).data(k)
                            Dim l As Integer = 1
                            For l = 1 To col.Count
                                If LayerObjectClass.IsSameGraphy(col(l), gb) Then Exit For
                            Next
                            If l > col.Count Then dCol.Add(gb)
                        Next
                        '创建墙面装修
                        For k As Integer = 1 To dCol.Count
                            Dim wjfids() As Integer = Nothing
                            Dim wjfnos() As Integer = Nothing
                            ' Walls at this member are searched on the wall layer of the same
                            ' paper. wjfnos and wjfids are parallel arrays, one layer number per
                            ' wall fid.
                            GetDecoWallls(CType(dCol(k), GraphicsBlock), GetRealCNO(DecoPubids(i), WallClass.QCNO), wjfnos, wjfids)
                            If wjfids Is Nothing Then Continue For
                            Dim wallgp As GraphicsBlock
                            Dim wallgrec As GraphyRec
                            Dim wallType As String
                            For c As Integer = 0 To wjfids.Length - 1
                                wallgrec = New GraphyRec
                                wallgp = CadObj.GetObjValue(wjfnos(c), wjfids(c), wallgrec)
                                wallType = GetWallType(CadObj, wjfnos(c), wjfids(c))
                                '获取墙体类型，生成装饰
                                If yfqt = "" Then
                                    If wallType <> "0墙" AndAlso wallType <> "幕墙" AndAlso wallType <> "" Then
                                        CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                    End If
                                ElseIf yfqt = "砼墙" Then
                                    If wallType = "砼墙" Then
                                        If yfjc = "" Then
                                            CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                        Else
                                            ' When an insulation filter is set, the wall qualifies
                                            ' only if IsHaveBaoWen agrees: True needs "有保温" and
                                            ' False needs "无保温".
                                            If IsHaveBaoWen(DecoPubids(i), wallgp) Then
                                                If yfjc = "有保温" Then
                                                    CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                End If
                                            Else
                                                If yfjc = "无保温" Then
                                                    CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf yfqt = "砌筑墙" Then
                                    If wallType = "砖墙" Then
                                        ' The material is read for every brick wall but is
                                        ' compared only when yfcz is set.
                                        Dim czStr As String = GetZWallCZ(CadObj, wjfnos(c), wjfids(c))
                                        If yfcz = "" Then
                                            If yfjc = "" Then
                                                CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                            Else
                                                If IsHaveBaoWen(DecoPubids(i), wallgp) Then
                                                    If yfjc = "有保温" Then
                                                        CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                    End If
                                                Else
                                                    If yfjc = "无保温" Then
                                                        CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If czStr = yfcz Then
                                                If yfjc = "" Then
                                                    CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                Else
                                                    If IsHaveBaoWen(DecoPubids(i), wallgp) Then
                                                        If yfjc = "有保温" Then
                                                            CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                        End If
                                                    Else
                                                        If yfjc = "无保温" Then
                                                            CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf yfqt = "栏板" Then
                                    If wallType = "栏板" Then
                                        CreateRoomLabWall(wjfnos(c), wjfids(c), CType(dCol(k), GraphicsBlock), -decopubtype, fids(j), DecoPubids(i))
                                    End If
                                End If
                            Next
                        Next
                    End If
                ElseIf decotype = "踢脚线" Then  '创建踢脚线
                    Dim path As GraphicsPath = Nothing
                    LayerObjectClass.GraphyTransPath(roomobj, path)
                    ' This Continue For moves on to the next room.
                    If path Is Nothing Then Continue For
                    Dim rwall As GraphicsBlock = Nothing
                    Dim rec1 As GraphyRec = New GraphyRec
                    If TypeOf roomobj Is UnionBlock Then
                        '提取多重线的房间构件
                        For k As Integer = 0 To onobjfids.Length - 1
                            rwall = CadObj.GetObjValue(CNO, onobjfids(k), rec1)
                            If rwall.PenCode = PenCode OrElse rwall.PenCode = PenCode + 1 Then
                                ' Old skirting is removed from CNO and CNO+1 only.
                                If OverlayClass.IsOnObjPath(roomobj, rwall) Then
                                    CadObj.DeleteObject(CNO, onobjfids(k))
                                    CadObj.DeleteObject(CNO + 1, onobjfids(k))
                                End If
                            End If
                        Next
                        Dim dCol As New Microsoft.VisualBasic.Collection
                        For k As Integer = 1 To CType(roomobj, UnionBlock).data.Count
                            Dim gb As GraphicsBlock = CType(roomobj, UnionBlock).data(k)
                            Dim alfids() As Integer = Nothing
                            Dim alfnos() As Integer = Nothing
                            ' Members with no wall still receive skirting. When walls are found,
                            ' only the first is checked, on the layer that Swalefno maps it to.
                            GetDecoWallls(gb, GetRealCNO(DecoPubids(i), WallClass.QCNO), alfnos, alfids)
                            If alfids IsNot Nothing Then
                                Dim garec As New GraphyRec
                                CadObj.GetRecByfid(LayerObjectClass.Swalefno(alfnos(0), WallClass.QCNO), alfids(0), garec)
                                ' A type of 0, or the class "栏杆" or "幕墙", on that first wall
                                ' suppresses skirting for this member.
                                If garec.type = 0 Then Continue For
                                Dim typename As String = DBOperationClass.GetClassName(garec.type)
                                If typename = "栏杆" Or typename = "幕墙" Then
                                    Continue For
                                End If
                            End If
                            ' Each piece gets its own status and fid, and its caption holds the
                            ' room fid, as with floor and ceiling finishes.
                            Dim status As Integer = LayParamClass.ApendLayParam()
                            Dim newrec As New GraphyRec
                            newrec.fid = ProjFid.NextVal
                            newrec.type = -decopubtype
                            newrec.status = status
                            newrec.caption = fids(j)
                            ' Both branches compute label points from the room path and this
                            ' member, draw them on CNO+1, and add the member with the decoration
                            ' pen on CNO.
                            If TypeOf gb Is PolyLineBlock Then
                                GetWallLabPs(path, gb)
                                AddLines(CNO + 1, newrec, CadObj, IntWallLabPs, PenCode, 0)
                                gb.PenCode = PenCode
                                Me.AddGraphy(gb, CNO, newrec)
                            Else
                                GetWallLabPs(path, gb)
                                AddLines(CNO + 1, newrec, CadObj, IntWallLabPs, PenCode, 0)
                                gb.PenCode = PenCode
                                Me.AddGraphy(gb, CNO, newrec)
                            End If

                        Next

                    End If

                End If
            Next
        Next
        ' Redraws once, after every room has been updated.
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Fills the three wall filters by reference through GetPubProper for the decoration pubid.
    ''' </summary>
    Private Sub GetIntWallInfo(pubid As Integer, ByRef yfqt As String, ByRef yfcz As String, ByRef yfjc As String)
        GetPubProper(pubid, yfqt, yfcz, yfjc)
    End Sub
End Class
