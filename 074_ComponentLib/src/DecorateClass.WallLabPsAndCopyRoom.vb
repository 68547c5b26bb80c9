' Builds the point lists that draw small triangular wall markers and a ceiling marker, and copies
' decoration objects from one paper's layers to another's. Each wall-marker routine overwrites the
' shared IntWallLabPs array: an apex at the wall's midpoint, two base corners, and the apex
' repeated to close the outline. Only the base corners are rotated, about the apex. CopyObj first
' clears the target decoration layers, then copies each source object into layers Mfno, Mfno+1 and
' Mfno+2 under a fresh fid. For roof pen codes it also runs CreateWMQJ, and for rooms it runs
' CopyRoom, linking the extra copies back to the new fid.
Imports CadLib
Imports Func
Imports System.Drawing.Drawing2D

Partial Public Class DecorateClass
    Inherits BaseComponet

    ''' <summary>
    ''' 获取线条墙标注点
    ''' </summary>
    ''' <param name="Fid"></param>
    ''' <param name="graphy">房间连接线</param>
    ''' <remarks></remarks>
    Public Sub GetLineWallLabPs(ByVal Fid As Integer, ByVal graphy As GraphicsBlock)
        Dim qFid As Integer, i As Integer
        Dim pt1, pt2 As PointDouble
        Dim pb As New PolyLineBlock
        Dim pt3 As PointDouble
        Dim ang, qAng As Double
        Dim pt4 As New PointDouble

        ' Reads the polyline stored under the same fid in the real layer for WallClass.QCNO. If
        ' nothing is found there, the connecting line itself is used, so pb.ps must then hold at
        ' least two points.
        cadObj.GetObjValue(pb, GetRealCNO(WallClass.QCNO), Fid)
        If pb Is Nothing OrElse pb.ps Is Nothing Then
            pb = graphy
        End If
        ' pt3 is the rounded midpoint of pb's first segment, and qAng is that segment's direction.
        pt3.X = CInt((pb.ps(0).X + pb.ps(1).X) / 2)
        pt3.Y = CInt((pb.ps(0).Y + pb.ps(1).Y) / 2)
        qAng = ComponentMath.GetLineAngle(pb.ps(0), pb.ps(1))

        graphy.GetBegEndPoint(pt1, pt2)
        pt4.X = (pt1.X + pt2.X) / 2
        pt4.Y = (pt1.Y + pt2.Y) / 2
        Dim pt5 As New PointDouble
        ' Projects pt3 onto the graphy line. A point 1000 units away at a right angle to pb's
        ' segment is intersected with pt1–pt2, and the new qAng follows the direction from pt3
        ' toward that foot plus 90. The marker therefore faces from pb toward the connecting line.
        pt5 = ComponentMath.GetExtendPt(pt3, qAng + 90, 1000)
        pt5 = ComponentMath.GetTowLineIntersecPt(pt5, pt3, pt1, pt2)
        qAng = ComponentMath.GetLineAngle(pt3, pt5) + 90

        ' Unrotated triangle with side 120: corners at ±60 in X and CInt(120·cos30°) =
        ' CInt(103.92) = 104 below the apex in Y. The distance from the apex to each corner is
        ' √(60²+104²) ≈ 120.
        IntWallLabPs(0) = pt4
        IntWallLabPs(1).X = pt4.X - 60
        IntWallLabPs(1).Y = CInt(pt4.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(2).X = pt4.X + 60
        IntWallLabPs(2).Y = CInt(pt4.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(3) = IntWallLabPs(0)
        ' Rotates only the entries between the first and the last, because both of those are the
        ' apex, which is the rotation centre.
        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), qAng, IntWallLabPs(0))
        Next
    End Sub

    ''' <summary>
    ''' Same triangle placed at the rounded midpoint of pt1–pt2 and rotated by the segment's
    ''' direction, with no lookup of stored geometry.
    ''' </summary>
    Public Sub GetLineWallLabPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim i As Integer
        Dim pt4 As New PointDouble
        Dim qAng As Double

        pt4.X = CInt((pt1.X + pt2.X) / 2)
        pt4.Y = CInt((pt1.Y + pt2.Y) / 2)
        qAng = ComponentMath.GetLineAngle(pt1, pt2)
        qAng = ComponentMath.GetLineAngle(pt1, pt2)
        IntWallLabPs(0) = pt4
        IntWallLabPs(1).X = pt4.X - 60
        IntWallLabPs(1).Y = CInt(pt4.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(2).X = pt4.X + 60
        IntWallLabPs(2).Y = CInt(pt4.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(3) = IntWallLabPs(0)


        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), qAng, IntWallLabPs(0))
        Next
    End Sub

    ''' <summary>
    ''' 获取弧形墙标注点
    ''' </summary>
    ''' <param name="ori">弧线原点</param>
    ''' <param name="r">半径</param>
    ''' <param name="sAng">弧形起始角度</param>
    ''' <param name="eAng">弧形终止角度</param>
    ''' <remarks></remarks>
    Public Sub GetArcWallLabPs(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double)
        ' pt1 and pt2 are computed but not used further. The apex is the point on the circle at
        ' the mean of the two angles: for example sAng 0, eAng 90 puts it at radius r along 45°,
        ' and the rotation becomes 135.
        Dim pt1, pt2 As PointDouble
        pt1 = ComponentMath.GetExtendPt(ori, sAng, r)
        pt2 = ComponentMath.GetExtendPt(ori, eAng, r)
        Dim pt3 As PointDouble, qAng As Double
        pt3 = ComponentMath.GetExtendPt(ori, (sAng + eAng) / 2, r)


        ' Unlike the line versions, these coordinates are not rounded with CInt, so the corners
        ' keep fractional values.
        IntWallLabPs(0) = pt3
        IntWallLabPs(1).X = pt3.X - 60
        IntWallLabPs(1).Y = pt3.Y + 120 * System.Math.Cos(Math.PI / 6)
        IntWallLabPs(2).X = pt3.X + 60
        IntWallLabPs(2).Y = pt3.Y + 120 * System.Math.Cos(Math.PI / 6)
        IntWallLabPs(3) = IntWallLabPs(0)

        Dim i As Integer
        qAng = 0
        qAng = (sAng + eAng) / 2 + 90

        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), qAng, IntWallLabPs(0))
        Next
    End Sub


    '获得电梯井墙的标注点
    Public Sub GetWallLabPs(ByVal path As GraphicsPath, ByVal graphy As GraphicsBlock)
        ' Handles only PolyLineBlock and ArcBlock; null or any other block leaves IntWallLabPs
        ' unchanged.
        If graphy Is Nothing Then
            Exit Sub
        End If
        Dim pt1, pt2, pt3, pt4, pt5, pt6 As PointDouble, qAng, sAng, eAng As Double, radius As Double, i As Integer, j As Integer, pt7 As Point
        pt1 = New PointDouble
        pt2 = New PointDouble
        pt3 = New PointDouble
        qAng = 0
        If TypeOf graphy Is PolyLineBlock Then
            graphy.GetBegEndPoint(pt1, pt2)
            pt3.X = CInt((pt1.X + pt2.X) / 2)
            pt3.Y = CInt((pt1.Y + pt2.Y) / 2)
            qAng = ComponentMath.GetLineAngle(pt1, pt2)
        ElseIf TypeOf graphy Is ArcBlock Then
            graphy.GetBegEndPoint(pt1, pt2)
            qAng = ComponentMath.GetLineAngle(pt1, pt2)

            pt6 = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            radius = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            ' Arc angles are mirrored as 360 minus the stored end and start before taking their
            ' midpoint. For example StartAng 30 and EndAng 90 give sAng 270 and eAng 330, so the
            ' apex lies at 300° on the arc. qAng for an arc stays the chord angle from pt1 to pt2.
            sAng = 360 - DirectCast(graphy, ArcBlock).EndAng
            eAng = 360 - DirectCast(graphy, ArcBlock).StartAng
            pt3 = ComponentMath.GetExtendPt(pt6, (sAng + eAng) / 2, radius)
        Else
            Exit Sub
        End If
        IntWallLabPs(0) = pt3
        IntWallLabPs(1).X = pt3.X - 60
        IntWallLabPs(1).Y = CInt(pt3.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(2).X = pt3.X + 60
        IntWallLabPs(2).Y = CInt(pt3.Y + 120 * System.Math.Cos(Math.PI / 6))
        IntWallLabPs(3) = IntWallLabPs(0)

        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), qAng, IntWallLabPs(0))
        Next

        ' Probe point: pt4 is the midpoint of the rotated base, and pt5 lies 30 units from the
        ' apex along the apex–base axis with a negative distance. It is converted to Point so it
        ' can be passed to GraphicsPath.IsVisible.
        pt4 = New PointDouble
        pt4.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2
        pt4.Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2
        pt5 = ComponentMath.GetExtendPt(IntWallLabPs(0), pt4, -30)
        pt7.X = pt5.X
        pt7.Y = pt5.Y
        ' If the probe falls inside path, the first orientation is kept. Otherwise the triangle is
        ' rebuilt using the angle from pt2 to pt1, which turns it by 180° to the other side of the
        ' wall.
        If path.IsVisible(pt7) Then

        Else
            qAng = ComponentMath.GetLineAngle(pt2, pt1)
            IntWallLabPs(0) = pt3
            IntWallLabPs(1).X = pt3.X - 60
            IntWallLabPs(1).Y = CInt(pt3.Y + 120 * System.Math.Cos(Math.PI / 6))
            IntWallLabPs(2).X = pt3.X + 60
            IntWallLabPs(2).Y = CInt(pt3.Y + 120 * System.Math.Cos(Math.PI / 6))
            IntWallLabPs(3) = IntWallLabPs(0)
            For j = 1 To IntWallLabPs.Length - 2
                ComponentMath.RotatePoint(IntWallLabPs(j), qAng, IntWallLabPs(0))
            Next
        End If
    End Sub

    '获得弧形墙的标注点
    Public Sub GetArcWallLabPs(ByVal fid As Integer, ByVal Graphy As GraphicsBlock)
        ' Graphy must be an ArcBlock, or the DirectCast below throws. The first GetArcObj call's
        ' result is replaced by the second call before it is read.
        Dim arcObj As New ArcBlock
        GetArcObj(arcObj, fno, fid)
        Dim radius As Double
        Dim pt1, pt2, pt3 As PointDouble, qAng, sAng, eAng As Double
        Graphy.GetBegEndPoint(pt1, pt2)

        Dim pt4 As PointDouble
        pt4 = New PointDouble
        sAng = 360 - DirectCast(Graphy, ArcBlock).EndAng
        eAng = 360 - DirectCast(Graphy, ArcBlock).StartAng
        pt4 = ComponentMath.GetExtendPt(ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), (sAng + eAng) / 2, ComponentMath.GetRadiusByMbr(Graphy.DblMbr))
        ' mutipe flips the triangle's base to the other side of the apex. It becomes -1 when
        ' Graphy's radius is larger than the radius of the arc read from the Swalefno layer for
        ' the same fid, and 1 otherwise, including when the two radii are equal.
        Dim mutipe As Integer = 0
        Dim radiusA, radiusB As Double
        radiusA = ComponentMath.GetRadiusByMbr(Graphy.DblMbr)
        GetArcObj(arcObj, LayerObjectClass.Swalefno(fno, WallClass.QCNO), fid)
        radiusB = ComponentMath.GetRadiusByMbr(arcObj.DblMbr)
        If radiusA > radiusB Then
            mutipe = -1
        Else
            mutipe = 1
        End If
        IntWallLabPs(0) = pt4
        IntWallLabPs(1).X = pt4.X - 60
        IntWallLabPs(1).Y = pt4.Y + 120 * System.Math.Cos(Math.PI / 6) * mutipe
        IntWallLabPs(2).X = pt4.X + 60
        IntWallLabPs(2).Y = pt4.Y + 120 * System.Math.Cos(Math.PI / 6) * mutipe
        IntWallLabPs(3) = IntWallLabPs(0)
        Dim i As Integer
        qAng = 0

        ' The rotation uses the direction from the apex toward the centre of the arc read from the
        ' Swalefno layer, minus 270.
        qAng = ComponentMath.GetLineAngle(pt4, ComponentMath.GetOriginPtByMbr(arcObj.DblMbr)) - 270
        For i = 1 To IntWallLabPs.Length - 2
            ComponentMath.RotatePoint(IntWallLabPs(i), qAng, IntWallLabPs(0))
        Next
    End Sub
    ''' <summary>
    ''' 天花板打点的标注点
    ''' </summary>
    ''' <param name="pt">标注原点</param>
    ''' <remarks></remarks>
    Public Sub GetCeilingLablePs(ByVal pt As PointDouble)
        ' Nine points drawn as one outline. First comes a triangle whose base lies 104 above pt (Y
        ' minus 104) and which returns to pt. Then comes a 120-wide, 60-tall box below pt:
        ' (X−60,Y), (X−60,Y+60), (X+60,Y+60), (X+60,Y). The outline ends back at pt. No rotation
        ' is applied.
        CeilingLablePs(0) = pt
        CeilingLablePs(1).X = pt.X - 60
        CeilingLablePs(1).Y = pt.Y - CInt(120 * System.Math.Cos(Math.PI / 6))
        CeilingLablePs(2).X = pt.X + 60
        CeilingLablePs(2).Y = pt.Y - CInt(120 * System.Math.Cos(Math.PI / 6))
        CeilingLablePs(3) = pt
        CeilingLablePs(4).X = pt.X - 60
        CeilingLablePs(4).Y = pt.Y
        CeilingLablePs(5).X = pt.X - 60
        CeilingLablePs(5).Y = pt.Y + 60
        CeilingLablePs(6).X = pt.X + 60
        CeilingLablePs(6).Y = pt.Y + 60
        CeilingLablePs(7).X = pt.X + 60
        CeilingLablePs(7).Y = pt.Y

        CeilingLablePs(8) = pt
    End Sub
    ''' <summary>
    ''' 生成屋面窗
    ''' </summary>
    ''' <param name="yfno"></param>
    ''' <param name="yfid"></param>
    ''' <param name="mfno"></param>
    ''' <param name="status"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub CreateWMQJ(ByVal yfno As Integer, ByVal yfid As Integer, ByVal mfno As Integer, ByVal status As Integer, ByVal type As Integer)
        Dim obj As GraphicsBlock
        obj = CadObj.GetObjValue(yfno, yfid)
        If obj Is Nothing Then Exit Sub

        ' Candidates are every object in yfno inside the source object's bounding rectangle, but
        ' only those whose status equals yfid are copied. Status therefore works as a link to the
        ' parent object.
        Dim mbr As New MBRVar
        Func.LayerObjectClass.GetMbrValue(obj, mbr)
        Dim fids() As Integer = Nothing
        Func.LayerObjectClass.GetObjfidsBymbr(cadObj, mbr, yfno, fids)
        If fids Is Nothing Then Exit Sub
        Dim rec As New GraphyRec, jdrec As GraphyRec
        Dim i As Integer
        For i = 0 To fids.Length - 1
            obj = CadObj.GetObjValue(yfno, fids(i), rec)
            If rec.status = yfid Then
                ' Each copy gets a new fid, the given type, and the caller's status; CopyObj
                ' passes the new parent's fid as status, so copies point to the copied parent. The
                ' yfno+2 counterpart is appended to mfno+2 with the same jdrec, changing only its
                ' caption, so both layers share that fid.
                jdrec = New GraphyRec
                jdrec.type = type
                jdrec.status = status
                jdrec.fid = ProjFid.NextVal
                jdrec.caption = rec.caption
                CadObj.AppendObject(mfno, obj, jdrec)
                obj = CadObj.GetObjValue(yfno + 2, fids(i), rec)
                If obj Is Nothing Then Continue For
                jdrec.caption = rec.caption
                CadObj.AppendObject(mfno + 2, obj, jdrec)
            End If
        Next
    End Sub

    Private Sub CopyRoom(ByVal CadObj As CadLib.CadCore, ByVal yfno As Integer, ByVal oldfid As Integer, ByVal mfno As Integer, ByVal newfid As Integer)
        Dim fids() As Integer = Nothing
        Dim ToCheckVP As BaseComponet = Nothing

        ' GetRoomCptFid fills fids with the components belonging to the old room.
        GetRoomCptFid(CadObj, yfno, oldfid, fids)
        If fids Is Nothing Then Exit Sub

        Dim i As Integer, typ As Integer, state As Integer, fid As Integer
        Dim pb As GraphicsBlock
        Dim rec As GraphyRec
        For i = 0 To fids.Length - 1
            fid = fids(i)
            rec = New GraphyRec
            CadObj.GetRecByfid(yfno, fid, rec)
            ' typ holds a new fid, not a type. caption is set to newfid, so each copied component
            ' refers to the new room. The same record is used for layers mfno and mfno+1, so both
            ' copies share one fid.
            typ = ProjFid.NextVal
            state = LayParamClass.EditLayParam(CadObj, yfno, fid)
            rec.fid = typ
            rec.status = state
            rec.caption = newfid
            pb = CadObj.GetObjValue(yfno, fid)
            If pb IsNot Nothing Then
                CadObj.AppendObject(mfno, pb, rec)
            End If
            pb = CadObj.GetObjValue(yfno + 1, fid)
            If pb IsNot Nothing Then
                CadObj.AppendObject(mfno + 1, pb, rec)
            End If
        Next

    End Sub
    ''' <summary>
    ''' 删除装饰图层
    ''' </summary>
    ''' <param name="fnos">装饰图层fno的值</param>
    ''' <remarks></remarks>
    Public Sub ClearDecoLayer(ByVal fnos() As Integer, ByVal PenCode As Integer, ByVal CadObj As CadLib.CadCore)
        Dim fids() As Integer = Nothing
        If fnos Is Nothing Then
            Exit Sub
        End If
        ' fids are listed from the first layer only. Each matching fid is then deleted from every
        ' layer in fnos, so these layers are expected to share fids.
        Dim deletefno2 As Integer = fnos(0)
        CadObj.GetAllObjs(deletefno2, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim i As Integer, obj As GraphicsBlock, j As Integer
        ' When PenCode is 1, records with a negative type are deleted whatever their pen code.
        ' Objects with pen code 1 or 2 are deleted as well.
        If PenCode = 1 Then
            Dim deleterec1 As GraphyRec
            For i = 0 To fids.Length - 1
                deleterec1 = New GraphyRec
                obj = cadObj.GetObjValue(deletefno2, fids(i), deleterec1)
                If deleterec1.type < 0 Then
                    For j = 0 To fnos.Length - 1
                        cadObj.DeleteObject(fnos(j), fids(i))
                    Next
                ElseIf obj IsNot Nothing Then
                    If obj.PenCode <> PenCode And obj.PenCode <> PenCode + 1 Then
                        Continue For
                    End If
                    For j = 0 To fnos.Length - 1
                        cadObj.DeleteObject(fnos(j), fids(i))
                    Next
                End If
            Next
        Else
            ' For any other PenCode, records with a negative type are kept. Only objects whose pen
            ' code is PenCode or PenCode+1 are deleted; for example, PenCode 10 removes pen codes
            ' 10 and 11.
            Dim deleterec2 As GraphyRec
            Dim j2 As Integer

            For i = 0 To fids.Length - 1
                deleterec2 = New GraphyRec

                obj = cadObj.GetObjValue(deletefno2, fids(i), deleterec2)
                If deleterec2.type >= 0 Then
                    If obj IsNot Nothing Then
                        If obj.PenCode <> PenCode And obj.PenCode <> PenCode + 1 Then
                            Continue For
                        End If
                        For j2 = 0 To fnos.Length - 1
                            cadObj.DeleteObject(fnos(j2), fids(i))
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 装饰
    ''' </summary>
    ''' <param name="yPaperId"></param>
    ''' <param name="mPaperId"></param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        ' Target layers that are cleared before copying, in the order passed to ClearDecoLayer.
        ' The first one, ZSCNO, decides which fids are examined.
        Dim arr(2) As Integer
        arr(0) = CadObj.GetRealFno(mPaperId, ZSCNO)  '文字标注
        arr(1) = CadObj.GetRealFno(mPaperId, ZSLABCNO)  '装饰标签
        arr(2) = CadObj.GetRealFno(mPaperId, ZSFCNO)  '小房间标注


        Dim Yfno, Mfno, PenCode, PenCode2 As Integer
        PenCode = Func.DBOperationClass.GetLayPenCode(comptype)
        PenCode2 = Func.DBOperationClass.GetLayPenCode("屋面")

        ' When the component type shares the roof pen code P, objects with pen codes P+2 and P+3
        ' are cleared first. Those are the codes skipped during copying below.
        If PenCode = PenCode2 Then ClearDecoLayer(arr, PenCode2 + 2, CadObj)
        ClearDecoLayer(arr, PenCode, CadObj)
        InitLayer("装饰", mPaperId) '初始化到图层

        Dim fids() As Integer = Nothing
        Dim names() As Integer = Nothing

        ' CopyCom fills fids and names as parallel arrays: names(k) is the type used for objects
        ' linked to fids(k).
        CopyCom(yPaperId, mPaperId, comptype, fids, names)

        Mfno = 0
        Yfno = 0

        Yfno = CadObj.GetRealFno(yPaperId, ZSCNO)
        Mfno = CadObj.GetRealFno(mPaperId, ZSCNO)
        If fids Is Nothing Then Exit Sub
        Dim Objfids() As Integer, typ As Integer, subrec As GraphyRec, m As Integer, k As Integer
        Dim obj As GraphicsBlock, objfid As Integer, objstate As Integer
        Dim kk As Integer
        For k = 0 To fids.Length - 1
            Objfids = Nothing
            ' Selects source objects whose field 2 equals fids(k), that is, the objects attached
            ' to that component.
            CadObj.GetFidsByField(Yfno, Objfids, 2, fids(k))
            If Objfids Is Nothing OrElse Objfids.Length = 0 Then Continue For
            typ = names(k)
            subrec = New GraphyRec
            subrec.caption = Func.DBOperationClass.GetNameByType(typ)
            subrec.type = typ
            For m = 0 To Objfids.Length - 1
                kk = Objfids(m)
                ' A new fid is drawn before the null check, so a missing object still uses up one
                ' value from ProjFid.
                objfid = ProjFid.NextVal

                objstate = Func.LayParamClass.EditLayParam(CadObj, Yfno, kk)
                subrec.fid = objfid
                subrec.status = objstate
                obj = CadObj.GetObjValue(Yfno, kk)
                If obj Is Nothing Then Continue For
                ' With roof pen code P: objects coded P+2 or P+3 are skipped. Objects coded P or
                ' P+1 are copied on three layers and also produce linked copies through
                ' CreateWMQJ. Every other object is copied on three layers, plus room components
                ' when comptype is "房间".
                If obj.PenCode = PenCode2 + 2 Or obj.PenCode = PenCode2 + 3 Then
                    Continue For
                ElseIf obj.PenCode = PenCode2 Or obj.PenCode = PenCode2 + 1 Then
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno, obj, subrec)
                    obj = CadObj.GetObjValue(Yfno + 1, kk)
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno + 1, obj, subrec)
                    obj = CadObj.GetObjValue(Yfno + 2, kk)
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno + 2, obj, subrec)

                    CreateWMQJ(Yfno, kk, Mfno, subrec.fid, typ)

                Else
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno, obj, subrec)
                    obj = CadObj.GetObjValue(Yfno + 1, kk)
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno + 1, obj, subrec)
                    obj = CadObj.GetObjValue(Yfno + 2, kk)
                    If obj IsNot Nothing Then CadObj.AppendObject(Mfno + 2, obj, subrec)

                    If comptype = "房间" Then CopyRoom(CadObj, Yfno, kk, Mfno, objfid)


                End If

            Next

        Next
    End Sub


    Public Function GetWallType(ByVal obj As GraphicsBlock, ByVal type As Integer) As String
        ' Type 0 returns "0墙". Type -1 is decided by pen code, matching either the "砼外墙" or the
        ' "砼内墙" layer pen code. Any other type is mapped through its class name, and an unlisted
        ' name returns an empty string.
        If type = 0 Then
            Return "0墙"
        End If
        Dim typ As String
        If type = -1 Then
            Dim pencode1, pencode2 As Integer
            pencode1 = Func.DBOperationClass.GetLayPenCode("砼外墙")
            pencode2 = Func.DBOperationClass.GetLayPenCode("砼内墙")
            If obj.PenCode = pencode1 OrElse obj.PenCode = pencode2 Then
                Return "砼墙"
            Else
                Return "砖墙"
            End If
        End If
        typ = Func.DBOperationClass.GetClassName(type)
        Select Case typ
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return "栏板"
            Case "幕墙"
                Return "幕墙"
            Case Else
                Return ""
        End Select
    End Function

    Public Function GetWallType(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As String
        ' A fid of -1 returns "砼墙" without reading a record. Otherwise the type comes from the
        ' stored record. Unlike the other overload, a type of -1 here falls through to the
        ' class-name mapping.
        If fid = -1 Then
            Return "砼墙"
        End If
        Dim type As Integer = 0
        Dim rec As New CadLib.GraphyRec
        cadobj.GetRecByfid(fno, fid, rec)
        type = rec.type

        If type = 0 Then
            Return "0墙"
        End If
        Dim typ As String
        typ = Func.DBOperationClass.GetClassName(type)
        Select Case typ
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return "栏板"
            Case "幕墙"
                Return "幕墙"
            Case Else
                Return ""
        End Select
    End Function

    Private Function GetRoomPoperty(ByVal type As Integer, ByVal name As String) As Integer

        Dim ds As DataSet = Nothing
        ' The positional ? parameters are filled in the order they are added: first type, then
        ' name. This query finds the reid of the named property for the item whose id is type.
        Dim sql As String = "select b.reid from ins_cpt_item a ,pub_cpt_item_property b where a.id=? and a.pub_id=b.pid and b.name=?"
        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)
        If Not g_db.QueryInterfacePara(sql, ds) Then Return 0

        ' Returns 0 when either query fails, finds no rows, or the reid is not numeric.
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Dim reid As Integer
        If Not IsNumeric(ds.Tables(0).Rows(0).Item("reid")) Then Return 0
        reid = ds.Tables(0).Rows(0).Item("reid")
        ' Second query checks that reid exists as an item id. If it does, the returned id equals
        ' reid.
        sql = "select id from pub_cpt_item where id=? "
        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(reid)
        If Not g_db.QueryInterfacePara(sql, ds) Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return ds.Tables(0).Rows(0).Item("id")
    End Function
End Class
