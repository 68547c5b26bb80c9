' Links decoration pieces to the walls they lie on, re-types decoration components, and colours
' them by class. The wall finders search the two wall layers inside a piece's bounding box and
' return the first wall whose line or arc matches the piece. When a component is re-typed, its
' graphic, label and text are rebuilt under a fresh fid. When a room is re-typed, the surfaces
' found inside it are re-typed from the new room's properties and linked to it through their
' caption. Roof pieces also get one edge object per segment.
Imports CadLib
Imports Func.LayParamClass
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Imports Func.DBOperationClass
Imports Func
Imports System.IO
Imports System.Data.SqlServerCe
Imports System.Data.Common
Imports System.Math
Imports System.Data
Imports System.Data.OleDb
Imports CPTCalc
Imports CADImport

Partial Public Class DecorateClass
    Inherits BaseComponet

    '获取构件相连接的墙
    Private Function GetDecoWalll(ByVal CadObj As CadCore, ByVal graphy As CadLib.GraphicsBlock, ByVal fno As Integer) As String
        ' Searches the wall layers at WallFno+1 and WallFno+2 and returns GetWallType for the
        ' first wall matching the piece, or "" if none matches. The first loop reads candidates
        ' from the +1 layer and applies only to pieces with pen code 5 or 6. The second loop reads
        ' the +2 layer and applies to any pen code.
        Dim WallFno As Integer = 0
        Dim Destfid As Integer = 0 '墙 
        Dim pWFids() As Integer
        Dim lwFids() As Integer
        Dim Rwfids() As Integer

        If graphy Is Nothing Then Return ""

        ' Swalefno turns the piece's layer number into the wall layer base, and every lookup below
        ' is relative to this base. It is only incremented right before a Return, so the loops
        ' always use the original base.
        WallFno = Func.LayerObjectClass.Swalefno(fno, ComponentLib.WallClass.QCNO)

        pWFids = Nothing
        Dim Mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(graphy, Mbr)
        ' Only objects touching the piece's bounding box are candidates. Both result arrays stay
        ' Nothing when that layer has nothing in the box.
        CadObj.GetLayerObj(WallFno + 1, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pWFids, True)

        lwFids = Nothing
        CadObj.GetLayerObj(WallFno + 2, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, lwFids, True)

        Rwfids = Nothing
        ' Getfids merges the two layer results into Rwfids. Each fid is later read from both the
        ' +1 and the +2 layer.
        Getfids(pWFids, lwFids, Rwfids)
        If Rwfids Is Nothing Then Return ""

        Dim Rec As New CadLib.GraphyRec
        Dim wallgraphy As CadLib.GraphicsBlock = Nothing
        For lay = 0 To Rwfids.Length - 1
            ' Rec is refilled here for each candidate and is overwritten again by the GetRecByfid
            ' calls in the inner loops.
            wallgraphy = CadObj.GetObjValue(WallFno + 1, Rwfids(lay), Rec)
            '线类构件
            If graphy.PenCode = 5 OrElse graphy.PenCode = 6 Then
                Dim pids() As Integer
                ' Candidates with type -1 are not returned themselves. If the line matches, the
                ' search moves to the walls inside that candidate's own bounding box.
                If Rec.type = -1 Then
                    '圆弧不适用,暂只考虑弧型按轴网合并的构件有装饰
                    If TypeOf graphy Is CadLib.ArcBlock Then Continue For
                    If IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                        GetMbrValue(wallgraphy, Mbr)
                        pids = Nothing
                        CadObj.GetLayerObj(WallFno + 1, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pids, True)
                        ' When the +1 layer has nothing inside the candidate's box, the +2 layer
                        ' is tried. Its first fid whose record is not type -1 is returned against
                        ' WallFno+2.
                        If pids Is Nothing Then
                            CadObj.GetLayerObj(WallFno + 2, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pids, True)
                            If pids Is Nothing Then Continue For
                            For k = 0 To pids.Length - 1
                                CadObj.GetRecByfid(WallFno, pids(k), Rec)
                                If Rec.type <> -1 Then
                                    Destfid = pids(k)
                                    WallFno = WallFno + 2
                                    Return GetWallType(CadObj, WallFno, Destfid)
                                End If
                            Next
                        Else
                            ' Records of type -1 or 0 are skipped, so the first wall with any
                            ' other type is returned against WallFno+1.
                            For k = 0 To pids.Length - 1
                                CadObj.GetRecByfid(WallFno, pids(k), Rec)
                                If Rec.type = -1 Or Rec.type = 0 Then Continue For
                                Destfid = pids(k)

                                WallFno = WallFno + 1
                                Return GetWallType(CadObj, WallFno, Destfid)
                            Next
                        End If
                    End If
                Else
                    ' Walls with a non-negative-one type are compared directly: a line piece must
                    ' match a line wall, and otherwise an arc wall is compared with the piece as
                    ' an arc.
                    If TypeOf graphy Is CadLib.PolyLineBlock Then
                        If TypeOf wallgraphy Is CadLib.PolyLineBlock Then

                            If IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                                Destfid = Rwfids(lay)
                                WallFno = WallFno + 1
                                Return GetWallType(CadObj, WallFno, Destfid)
                            End If
                        End If
                    ElseIf TypeOf wallgraphy Is CadLib.ArcBlock Then


                        Dim GraphyCir As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
                        Dim GraphyRadis As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
                        ' Both arcs get their centre and radius from their bounding rectangles.
                        ' Their angles are passed to IsArcAtArc as 360 minus the stored angle,
                        ' with end before start, for both the piece and the wall.
                        Dim GraphyEndA As Double = 360 - CType(graphy, CadLib.ArcBlock).EndAng
                        Dim GraphyStartA As Double = 360 - CType(graphy, CadLib.ArcBlock).StartAng
                        Dim wallcir As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(wallgraphy.DblMbr)
                        Dim wallRadis As Double = ComponentMath.GetRadiusByMbr(wallgraphy.DblMbr)
                        Dim wallEndA As Double = 360 - CType(wallgraphy, CadLib.ArcBlock).EndAng
                        Dim wallStartA As Double = 360 - CType(wallgraphy, CadLib.ArcBlock).StartAng
                        If ComponentMath.IsArcAtArc(GraphyCir, GraphyRadis, GraphyEndA, GraphyStartA, wallcir, wallRadis, wallEndA, wallStartA) Then
                            Destfid = Rwfids(lay)
                            WallFno = WallFno + 1
                            Return GetWallType(CadObj, WallFno, Destfid)
                        End If
                    End If
                End If
                
            End If
        Next
        ' This fallback runs only when the first loop returned nothing. It repeats the line and
        ' arc tests against the wall surface layer (+2) and never checks the candidate's type.
        For lay = 0 To Rwfids.Length - 1
            '墙面层
            wallgraphy = CadObj.GetObjValue(WallFno + 2, Rwfids(lay))
            If TypeOf graphy Is CadLib.PolyLineBlock Then
                If TypeOf wallgraphy Is CadLib.PolyLineBlock Then
                    If IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                        Destfid = Rwfids(lay)
                        WallFno = WallFno + 2
                        Return GetWallType(CadObj, WallFno, Destfid)
                    End If
                End If
            ElseIf TypeOf wallgraphy Is CadLib.ArcBlock Then
                Dim GraphyCir As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
                Dim GraphyRadis As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
                Dim GraphyEndA As Double = 360 - CType(graphy, CadLib.ArcBlock).EndAng
                Dim GraphyStartA As Double = 360 - CType(graphy, CadLib.ArcBlock).StartAng
                Dim wallcir As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(wallgraphy.DblMbr)
                Dim wallRadis As Double = ComponentMath.GetRadiusByMbr(wallgraphy.DblMbr)
                Dim wallEndA As Double = 360 - CType(wallgraphy, CadLib.ArcBlock).EndAng
                Dim wallStartA As Double = 360 - CType(wallgraphy, CadLib.ArcBlock).StartAng

                If ComponentMath.IsArcAtArc(GraphyCir, GraphyRadis, GraphyEndA, GraphyStartA, wallcir, wallRadis, wallEndA, wallStartA) Then
                    Destfid = Rwfids(lay)
                    WallFno = WallFno + 2
                    Return GetWallType(CadObj, WallFno, Destfid)
                End If
            End If
        Next
        Return ""
    End Function
    '获取房间的构件
    Private Sub GetRoomCptFid(ByVal CadObj As CadCore, ByVal currFno As Integer, ByVal currFid As Integer, ByRef temfids() As Integer)
        ' Appends to temfids the fids on currFno that belong to the room currFid. It does nothing
        ' unless that object has a non-negative type whose class is "房间". temfids is only ever
        ' grown, so callers pass Nothing to get only this room's pieces.
        Dim ztfids() As Integer = Nothing
        Dim pRec As New CadLib.GraphyRec
        Dim pGraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(currFno, currFid, pRec)
        If pGraphy Is Nothing Then Exit Sub

        Dim currCls As String = ""

        If pRec.type < 0 Then Exit Sub
        currCls = GetClassName(pRec.type)

        ztfids = Nothing

        If currCls = "房间" Then
            Dim Mbr As New CadLib.MBRVar
            GetMbrValue(pGraphy, Mbr)
            ' Candidates are the objects on the same layer inside the room's bounding box. AreaMP
            ' is the room outline as a path, used for the containment test below.
            CadObj.GetLayerObj(currFno, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, ztfids, True)
            Dim AreaMP As System.Drawing.Drawing2D.GraphicsPath = Nothing
            GraphyTransPath(pGraphy, AreaMP)
            If AreaMP Is Nothing Then Exit Sub
            If ztfids Is Nothing Then Exit Sub
            Dim realGarphy As CadLib.GraphicsBlock, UnionGraphy As CadLib.GraphicsBlock
            For i = 0 To ztfids.Length - 1
                If ztfids(i) <> currFid Then
                    realGarphy = CadObj.GetObjValue(currFno, ztfids(i), pRec)
                    If realGarphy Is Nothing Then Continue For
                    ' Only records with type zero or below are taken, which is the sign of an
                    ' attached surface rather than a room.
                    If pRec.type <= 0 Then
                        UnionGraphy = Nothing
                        ' A union block counts if IsSameGraphy says it equals the room's own
                        ' graphic. For any other shape, the counterpart on layer currFno+1 is
                        ' tested with IsIntArea instead.
                        If TypeOf realGarphy Is CadLib.UnionBlock Then
                            UnionGraphy = realGarphy
                            If IsSameGraphy(UnionGraphy, pGraphy) Then
                                If temfids Is Nothing Then
                                    ReDim temfids(0)
                                Else
                                    ' Each match grows the array by one slot and writes the fid
                                    ' into the new last slot.
                                    ReDim Preserve temfids(temfids.Length)
                                End If
                                temfids(temfids.Length - 1) = ztfids(i)
                            End If
                        Else
                            UnionGraphy = CadObj.GetObjValue(currFno + 1, ztfids(i))
                            If IsIntArea(UnionGraphy, AreaMP) Then
                                If temfids Is Nothing Then
                                    ReDim temfids(0)
                                Else
                                    ReDim Preserve temfids(temfids.Length)
                                End If
                                temfids(temfids.Length - 1) = ztfids(i)
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub
#Region "计算装饰面积参数"
    '判断面层图形是否在区域之内

    Private Function IsIntArea(ByVal AreaObj As CadLib.GraphicsBlock, ByVal Path As System.Drawing.Drawing2D.GraphicsPath) As Boolean

        '区域的三个点
        Dim Q1 As New CadLib.PointDouble
        ' Picks a corner Q1-Q2-Q3 of the shape, builds a sample point from it, and returns whether
        ' the room path contains that point. Shapes that are neither polylines nor union blocks
        ' return False.
        Dim Q2 As New CadLib.PointDouble
        Dim Q3 As New CadLib.PointDouble
        '辅助点
        Dim Q4 As CadLib.PointDouble
        Dim Q5 As CadLib.PointDouble
        Dim Q1Q2Q3 As Double, Q1Q2Q4 As Double
        Dim qux0 As Integer = 0
        Dim Tps As CadLib.PointDouble
        Dim Tps2 As CadLib.PointDouble
        ' Scans consecutive point triples and stops at the first whose angle is not within 0.001
        ' of 0, 180 or 360, meaning the points are not collinear. If every triple is collinear,
        ' the last one is kept. A polyline with fewer than three points leaves Q1 to Q3 at their
        ' defaults.
        If TypeOf AreaObj Is CadLib.PolyLineBlock Then
            Dim pline As CadLib.PolyLineBlock = AreaObj
            For qux0 = 0 To pline.ps.Length - 3
                Q1 = pline.ps(qux0)
                Q2 = pline.ps(qux0 + 1)
                Q3 = pline.ps(qux0 + 2)
                Q1Q2Q3 = 0.0#
                Q1Q2Q3 = ComponentMath.GetTowLinesAngle(Q3, Q1, Q2)
                If Not (Abs(Q1Q2Q3) < 0.001 Or Abs(Q1Q2Q3 - 360) < 0.001 Or Abs(Q1Q2Q3 - 180) < 0.001) Then
                    Exit For
                End If
            Next
        ElseIf TypeOf AreaObj Is CadLib.UnionBlock Then
            Dim pUnion As CadLib.UnionBlock = AreaObj
            Dim CADPt1 As CadLib.PointDouble
            Dim CADPt2 As CadLib.PointDouble
            Dim pgraphy As CadLib.GraphicsBlock
            Dim pNextgraphy As CadLib.GraphicsBlock
            ' The union's data collection is indexed from 1, so pairs run up to (Count-1, Count).
            ' The endpoint tests pick the shared endpoint as the corner Q2. If no endpoints
            ' coincide, the first piece's end is used as Q2.
            For qux0 = 1 To pUnion.data.Count - 1
                pgraphy = CType(pUnion.data.Item(qux0), CadLib.GraphicsBlock)
                pNextgraphy = CType(pUnion.data.Item(qux0 + 1), CadLib.GraphicsBlock)
                pgraphy.GetBegEndPoint(CADPt1, Tps)
                pNextgraphy.GetBegEndPoint(CADPt2, Tps2)
                If IsSamePoint(CADPt1, CADPt2) Then '两点相等
                    Q1 = Tps
                    Q2 = CADPt1
                    Q3 = Tps2
                ElseIf IsSamePoint(CADPt1, Tps2) Then
                    Q1 = Tps
                    Q2 = CADPt1
                    Q3 = CADPt2
                ElseIf IsSamePoint(Tps, CADPt2) Then
                    Q1 = CADPt1
                    Q2 = Tps
                    Q3 = Tps2
                Else
                    Q1 = CADPt1
                    Q2 = Tps
                    Q3 = CADPt2
                End If
                Q1Q2Q3 = 0.0#
                Q1Q2Q3 = ComponentMath.GetTowLinesAngle(Q3, Q1, Q2)
                If Not (Abs(Q1Q2Q3) < 0.001 Or Abs(Q1Q2Q3 - 360) < 0.001 Or Abs(Q1Q2Q3 - 180) < 0.001) Then
                    Exit For
                End If
            Next
        Else
            Return False
        End If
        ' Two rays of length 1000 start at Q2 and Q3. Each one turns from the Q1-Q2 or Q1-Q3
        ' direction by half of a corner angle from GetTowLinesAngle. Their intersection is the
        ' sample point.
        Q1Q2Q3 = ComponentMath.GetTowLinesAngle(Q1, Q3, Q2)
        Q1Q2Q4 = ComponentMath.GetLineAngle(Q1, Q2)
        Q4 = ComponentMath.GetExtendPt(Q2, Q1Q2Q4 + Q1Q2Q3 / 2, 1000)
        Q1Q2Q4 = ComponentMath.GetLineAngle(Q1, Q3)
        Q1Q2Q3 = ComponentMath.GetTowLinesAngle(Q1, Q2, Q3)
        Q5 = ComponentMath.GetExtendPt(Q3, Q1Q2Q4 + Q1Q2Q3 / 2, 1000)
        Dim Points As CadLib.PointDouble = ComponentMath.GetTowLineIntersecPt(Q2, Q4, Q3, Q5)

        ' GraphicsPath.IsVisible works in single precision, so the coordinates are converted with
        ' CSng.
        If Path.IsVisible(CSng(Points.X), CSng(Points.Y)) Then Return True

        Return False

    End Function
#End Region
    ''' <summary>
    ''' Adds one edge object per piece of a roof outline to RealZSCNO, plus an empty text of size
    ''' 120 under the same fid on RealZSFCNO, and colours both 15. A polyline gives one line per
    ''' segment, so n points give n-1 edges. A union block gives one edge per member. ChangeNameCPT
    ''' passes the roof's new fid as status.
    ''' </summary>
    Private Sub CreateWMQJ(ByVal obj As CadLib.GraphicsBlock, ByVal status As Integer, ByVal type As Integer)
        If obj Is Nothing Then Exit Sub
        Dim mrec As New CadLib.GraphyRec
        mrec.status = status
        mrec.type = type
        Dim mText As New CadLib.TextObjectBlock
        If TypeOf obj Is CadLib.PolyLineBlock Then

            For i = 0 To CType(obj, CadLib.PolyLineBlock).ps.Length - 2
                ' mrec is shared across iterations, so each edge must take a fresh fid before it
                ' is appended.
                mrec.fid = ProjFid.NextVal
                AddLine(RealZSCNO, mrec, CType(obj, CadLib.PolyLineBlock).ps(i), CType(obj, CadLib.PolyLineBlock).ps(i + 1), 0)
                mText.TextStr = ""
                mText.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, mText, mrec)

                CadObj.SetGraphyColor(RealZSCNO, mrec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, mrec.fid, 15)
            Next
        Else

            For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                mrec.fid = ProjFid.NextVal

                CadObj.AppendObject(RealZSCNO, CType(obj, CadLib.UnionBlock).data.Item(i), mrec)
                mText.TextStr = ""
                mText.TextSize = 120
                CadObj.AppendObject(RealZSFCNO, mText, mrec)
                CadObj.SetGraphyColor(RealZSCNO, mrec.fid, 15)
                CadObj.SetGraphyColor(RealZSFCNO, mrec.fid, 15)
            Next

        End If
    End Sub
    '修改构件类型
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        ' Re-types each listed component by rebuilding it under a new fid. The room branch also
        ' re-types or drops the surfaces that sit in the room.
        If fids Is Nothing Then Exit Sub

        Dim cptbridge As CadLib.GraphicsBlock, FontLab As CadLib.GraphicsBlock
        Dim i As Integer, Points() As CadLib.PointDouble, angle As Double
        Dim prec As CadLib.GraphyRec
        Dim the_fid As Integer
        Dim fidPt As CadLib.PointDouble
        Dim rec As CadLib.GraphyRec
        Dim ZtidsTemp() As Integer
        Dim rfid As Integer
        Dim LabPt As CadLib.PointDouble
        Dim ZtPt As CadLib.PointDouble
        Dim LabObj As CadLib.GraphicsBlock
        Dim fround As String

        If IsChangeRoom(type) = False Then
            For i = 0 To fids.Length - 1
                '将原图删除掉
                prec = New CadLib.GraphyRec
                ' The main, label and text objects are read before Delete runs, because they are
                ' re-added afterwards under the new fid.
                cptbridge = CadObj.GetObjValue(RealZSCNO, fids(i), prec)
                LabObj = CadObj.GetObjValue(RealZSLabCNO, fids(i))
                FontLab = CadObj.GetObjValue(RealZSFCNO, fids(i))

                If cptbridge Is Nothing Then Continue For

                prec.type = type
                the_fid = ProjFid.NextVal
                prec.fid = the_fid
                ' The status is read from the old fid, so it has to come before the Delete below.
                prec.status = LayParamClass.EditLayParam(CadObj, RealZSCNO, fids(i))

                Delete(RealZSCNO, fids(i))


                prec.caption = GetNameByType(type)

                ' The pen code follows the new type. The label copies it so both layers look
                ' alike.
                cptbridge.PenCode = GetLayPenCode(type)

                Me.AddGraphy(cptbridge, RealZSCNO, prec)


                '标注设置
                If Not LabObj Is Nothing Then
                    LabObj.PenCode = cptbridge.PenCode
                    Me.AddGraphy(LabObj, RealZSLabCNO, prec)
                End If

                ' With no text object, the text is placed from the label. A 9-point label puts the
                ' text at its first point shifted by 400 in X and -150 in Y. Any other label puts
                ' it 400 along the segment from the label's second point toward its third point.
                If FontLab Is Nothing Then
                    If LabObj Is Nothing Then Continue For
                    If CType(LabObj, PolyLineBlock).ps.Length = 9 Then
                        fidPt = CType(LabObj, PolyLineBlock).ps(0)

                        fidPt.X = fidPt.X + 400 ''相对于标签层偏移
                        fidPt.Y = fidPt.Y - 150

                        AddFont(RealZSFCNO, prec, CadObj, fidPt, fidPt, cptbridge.PenCode)
                    Else

                        ReDim Points(1)
                        Points(0) = CType(LabObj, PolyLineBlock).ps(1)
                        Points(1) = GetExtendPt(CType(LabObj, PolyLineBlock).ps(1), CType(LabObj, PolyLineBlock).ps(2), 400)

                        ' Both terms of the average are the label's second point, so the angle is
                        ' that of the line from the label's second point to its first point.
                        angle = GetLineAngle(New CadLib.PointDouble() With {.X = (CType(LabObj, PolyLineBlock).ps(1).X + CType(LabObj, PolyLineBlock).ps(1).X) / 2, .Y = (CType(LabObj, PolyLineBlock).ps(1).Y + CType(LabObj, PolyLineBlock).ps(1).Y) / 2}, CType(LabObj, PolyLineBlock).ps(0))

                        AddPosFont(RealZSFCNO, prec, CadObj, Points(0), Points(1), angle, cptbridge.PenCode)
                    End If
                Else

                    ' An existing text keeps its position, angle and pen code, and is only
                    ' re-created under the new record.
                    fidPt = New CadLib.PointDouble(CType(FontLab, CadLib.TextObjectBlock).X, CType(FontLab, CadLib.TextObjectBlock).Y)
                    AddFont(RealZSFCNO, prec, CadObj, fidPt, CType(FontLab, CadLib.TextObjectBlock).Angle, FontLab.PenCode)
                End If
                fround = GetClassName(prec.type)
                ' Only a new type whose class is "屋面" gets edge objects from CreateWMQJ.
                If fround = "屋面" Then
                    Me.CreateWMQJ(cptbridge, prec.fid, prec.type)
                End If
            Next
        Else
            Dim rec2 As CadLib.GraphyRec
            Dim YSType As Integer
            Dim [cobj] As CadLib.GraphicsBlock
            Dim cLabObj As CadLib.GraphicsBlock
            Dim RealType As Integer
            For i = 0 To fids.Length - 1
                rec = New CadLib.GraphyRec
                YSType = 0
                rfid = 0
                ' In this branch FontLab holds the label-layer object. The text is rebuilt 400 to
                ' the right of the point from GetLabLoction.
                cptbridge = CadObj.GetObjValue(RealZSCNO, fids(i), rec)

                FontLab = CadObj.GetObjValue(RealZSLabCNO, fids(i))

                If cptbridge Is Nothing Then Continue For


                YSType = rec.type
                rfid = ProjFid.NextVal
                rec.fid = rfid
                rec.status = LayParamClass.EditLayParam(CadObj, RealZSCNO, fids(i))
                rec.caption = GetNameByType(type)
                rec.type = type
                LabPt = GetLabLoction(cptbridge)
                ZtPt = New CadLib.PointDouble
                ZtPt.X = LabPt.X + 400
                ZtPt.Y = LabPt.Y

                Me.AddGraphy(cptbridge, RealZSCNO, rec)
                Me.AddGraphy(FontLab, RealZSLabCNO, rec)

                AddFont(RealZSFCNO, rec, CadObj, ZtPt, ZtPt, GetLayPenCode(rec.type))

                ZtidsTemp = Nothing

                ' The room's surfaces must be collected while the old room object still exists on
                ' RealZSCNO, because GetRoomCptFid reads it by the old fid. Deleting first would
                ' find nothing.
                GetRoomCptFid(CadObj, RealZSCNO, fids(i), ZtidsTemp)
                CadObj.DeleteObject(RealZSCNO, fids(i))
                CadObj.DeleteObject(RealZSFCNO, fids(i))
                CadObj.DeleteObject(RealZSLabCNO, fids(i))
                If ZtidsTemp Is Nothing Then Continue For
                rec2 = New CadLib.GraphyRec
                ' Each surface is read, deleted on all three layers, and re-added only if
                ' GetRoomPoperty gives a non-zero type for the new room. Otherwise it stays
                ' deleted.
                For j = 0 To ZtidsTemp.Length - 1
                    [cobj] = CadObj.GetObjValue(RealZSCNO, ZtidsTemp(j), rec2)
                    cLabObj = CadObj.GetObjValue(RealZSLabCNO, ZtidsTemp(j))
                    CadObj.DeleteObject(RealZSCNO, ZtidsTemp(j))
                    CadObj.DeleteObject(RealZSFCNO, ZtidsTemp(j))
                    CadObj.DeleteObject(RealZSLabCNO, ZtidsTemp(j))
                    ' Surface types are stored negative, so Abs gives the public id used for the
                    ' class name and property lookup.
                    fround = GetClassNameByPubid(Abs(rec2.type))
                    RealType = 0


                    ' Inner wall surfaces also match on their three attachment properties (wall,
                    ' material, base). Other classes match on the class name alone.
                    If fround = "内墙面" Then
                        Dim yfqt As String = ""
                        Dim yfcz As String = ""
                        Dim yfjc As String = ""
                        GetPubProper(Abs(rec2.type), yfqt, yfcz, yfjc)

                        RealType = GetRoomPoperty(type, "内墙面", yfqt, yfcz, yfjc)
                    Else
                        RealType = GetRoomPoperty(type, fround)
                    End If

                    If RealType <> 0 Then
                        ' The new type is stored negative again. The caption holds the new room
                        ' fid, which links the surface to its room. For example, if RealType is 31
                        ' and rfid is 57, the type becomes -31 and the caption becomes 57.
                        rec2.type = -RealType
                        rec2.fid = ProjFid.NextVal
                        rec2.caption = rfid
                        Me.AddGraphy([cobj], RealZSCNO, rec2)
                        Me.AddGraphy(cLabObj, RealZSLabCNO, rec2)
                       
                    End If
                Next

            Next

        End If

    End Sub
    ''' <summary>
    ''' 设置装饰颜色
    ''' </summary>
    ''' <param name="type">构件类型</param>
    ''' <param name="fno">构件的层号</param>
    ''' <param name="fid">构件id</param>
    ''' <remarks></remarks>
    Public Sub SetDecoColer(ByVal type As Integer, ByVal fno As Integer, ByVal fid As Integer)
        ' Sets the same colour index on layers fno, fno+1 and fno+2 for the fid. For example,
        ' "内墙面" gives 5 and "屋面" gives 13. A class name not listed leaves the colours unchanged.
        Dim currClsname As String = GetClassName(type)
        Select Case currClsname
            Case "房间"
                Me.CadObj.SetGraphyColor(fno, fid, 1)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 1)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 1)


            Case "楼地面" '此种情况面层不存在
                Me.CadObj.SetGraphyColor(fno, fid, 3)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 3)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 3)


            Case "内墙面"
                Me.CadObj.SetGraphyColor(fno, fid, 5)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 5)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 5)


            Case "天棚"
                Me.CadObj.SetGraphyColor(fno, fid, 7)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 7)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 7)

            Case "独立柱面"
                Me.CadObj.SetGraphyColor(fno, fid, 9)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 9)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 9)

            Case "外墙面"
                Me.CadObj.SetGraphyColor(fno, fid, 11)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 11)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 11)

            Case "屋面"
                Me.CadObj.SetGraphyColor(fno, fid, 13)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 13)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 13)

            Case "梁侧装饰"
                Me.CadObj.SetGraphyColor(fno, fid, 17)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 17)
                Me.CadObj.SetGraphyColor(fno + 2, fid, 17)
        End Select
    End Sub
    ''' <summary>
    ''' Finds the wall under a line piece and returns its layer and fid through wfno and wfid. wfno
    ''' is set to the wall base layer first and is only raised by 1 or 2 on a match. wfid is written
    ''' only on a match. Unlike the function version, there is no pen-code check and no arc test.
    ''' </summary>
    Private Sub GetDecoWalll(ByVal graphy As CadLib.GraphicsBlock, ByRef wfno As Integer, ByRef wfid As Integer)

        If graphy Is Nothing Then Exit Sub

        wfno = GetRealCNO(ComponentLib.WallClass.QCNO)

        Dim pWFids() As Integer = Nothing
        Dim Mbr As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(graphy, Mbr)
        CadObj.GetLayerObj(wfno + 1, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pWFids, True)

        Dim lwFids() As Integer = Nothing
        CadObj.GetLayerObj(wfno + 2, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, lwFids, True)

        Dim Rwfids() As Integer = Nothing
        Func.ComponentMath.Getfids(pWFids, lwFids, Rwfids)
        If Rwfids Is Nothing Then Exit Sub

        Dim Rec As New CadLib.GraphyRec
        Dim wallgraphy As CadLib.GraphicsBlock = Nothing
        For lay = 0 To Rwfids.Length - 1
            wallgraphy = CadObj.GetObjValue(wfno + 1, Rwfids(lay), Rec)
            If Rec.type = -1 Then '线类构件
                ' The type -1 case follows the same rule as the function version. Walls inside the
                ' candidate's box are taken from the +1 layer, skipping types -1 and 0, or from
                ' the +2 layer, skipping type -1.
                If Func.ComponentMath.IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                    Func.LayerObjectClass.GetMbrValue(wallgraphy, Mbr)
                    Dim pids() As Integer = Nothing
                    CadObj.GetLayerObj(wfno + 1, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pids, True)
                    If pids Is Nothing Then
                        CadObj.GetLayerObj(wfno + 2, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, pids, True)
                        If pids Is Nothing Then Continue For
                        For k = 0 To pids.Length - 1
                            CadObj.GetRecByfid(wfno, pids(k), Rec)
                            If Rec.type <> -1 Then
                                wfid = pids(k)
                                wfno = wfno + 2
                                Exit Sub
                            End If
                        Next
                    Else
                        For k = 0 To pids.Length - 1
                            CadObj.GetRecByfid(wfno, pids(k), Rec)
                            If Rec.type = -1 Or Rec.type = 0 Then Continue For
                            wfid = pids(k)

                            wfno = wfno + 1

                            Exit Sub
                        Next
                    End If
                End If
            Else
                If TypeOf graphy Is CadLib.PolyLineBlock Then
                    If TypeOf wallgraphy Is CadLib.PolyLineBlock Then
                        If IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                            wfid = Rwfids(lay)
                            wfno = wfno + 1
                            Exit Sub
                        End If
                    End If
                End If
            End If
           
        Next
        ' This fallback runs only when the first loop found nothing. It compares the piece with
        ' polylines on the wall surface layer.
        For lay = 0 To Rwfids.Length - 1
            wallgraphy = CadObj.GetObjValue(wfno + 2, Rwfids(lay))
            If TypeOf graphy Is CadLib.PolyLineBlock Then
                If TypeOf wallgraphy Is CadLib.PolyLineBlock Then
                    If IsLineCantionLine(CType(wallgraphy, PolyLineBlock).ps(0), CType(wallgraphy, PolyLineBlock).ps(1), CType(graphy, PolyLineBlock).ps(0), CType(graphy, PolyLineBlock).ps(1), False) Then
                        wfid = Rwfids(lay)
                        wfno = wfno + 2
                        Exit Sub
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only the class "房间" counts as a room change. It selects the branch in ChangeNameCPT that
    ''' also re-types the room's surfaces.
    ''' </summary>
    Private Function IsChangeRoom(ByVal type As Integer) As Boolean
        Dim objClassName As String = GetClassName(type)

        Select Case objClassName
            Case "房间"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Reads the three attachment properties of a public id. Each one is "" when it is not found or
    ''' the query fails.
    ''' </summary>
    Private Sub GetPubProper(ByVal pubid As Integer, ByRef yfqt As String, ByRef yfcz As String, ByRef yfjc As String)
        Dim mDataSet As DataSet = Nothing '用于记录集操作

        yfjc = GetPubProperParam(pubid, "依附基层")

        yfcz = GetPubProperParam(pubid, "依附材质")

        yfqt = GetPubProperParam(pubid, "依附墙体")

    End Sub

    ''' <summary>
    ''' Returns the value column of the first row whose pid and name match, or "" when the query
    ''' fails or finds no row.
    ''' </summary>
    Private Function GetPubProperParam(ByVal pubtype As Integer, ByVal Name As String) As String
        Dim mDataSet As DataSet = Nothing '用于记录集操作

        Dim msql As String = "select value from pub_cpt_item_property where pid=? and  name =?"
        ' The parameter collection belongs to the shared g_db, so it is cleared first. The
        ' parameters are positional: pid must be added before name to match the two ? marks.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubtype, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(Name, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(msql, mDataSet, "查询公共属性参数出错！") = False Then Return ""

        '如果查询成功
        If mDataSet.Tables(0).Rows.Count = 0 Then
            mDataSet.Dispose()
            mDataSet = Nothing
            Return ""

        Else
            '如果查找到符合条件的纪录
            GetPubProperParam = CStr(mDataSet.Tables(0).Rows(0).Item("value"))
            mDataSet.Dispose()
            mDataSet = Nothing
        End If

    End Function

End Class
