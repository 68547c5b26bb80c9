' Manages drawing objects kept on a trio of layers: a main layer plus label and label-text layers,
' which Delete and CopyObj reach as the main layer number plus 1 and plus 2, with one fid shared
' by an object, its label and its text. Wall matching searches the wall layers' plus-1 and plus-2
' layers inside a line's bounding rectangle, tests collinearity, then reads the match's record
' type. The label-point methods write four points into the shared IntWallLabPs array, so a caller
' must read it before the next such call. GetMidDeco widens a square search around a point, uses
' GetOrderLine to pick the nearest line or arc to the left, and hands that fid to CloseClass for a
' closed area. Retyping and copying rebuild objects under a new fid on the same trio.
Imports Func
Imports CadLib
Public Class BaoWenClass
    Inherits BaseComponet
    Public Shared BWCNO As Integer = 604 '保温层
    Public Shared BWLABCNO As Integer = 605 '保温层标注
    Public Shared BWFCNO As Integer = 606 '保温层标注文字
    ''' <summary>
    ''' Resolved once by GetRealCNO as each instance is constructed, so later changes to the shared
    ''' codes above do not reach an existing instance.
    ''' </summary>
    Public RealBWCNO As Integer = GetRealCNO(BWCNO) '保温层真实图层号
    Public RealBWLabCNO As Integer = GetRealCNO(BWLABCNO) '保温层标注真实图层号
    Public RealBWFCNO As Integer = GetRealCNO(BWFCNO) '保温层标注文字真实图层号
    ''' <summary>
    ''' Filled by GetLineWallLabPs and GetArcWallLabPs. Index 0 is the anchor, 1 and 2 are the
    ''' rotated corners, and 3 repeats index 0, so the four points trace a closed triangle from the
    ''' anchor back to itself.
    ''' </summary>
    Public IntWallLabPs(3) As PointDouble
    ''' <summary>
    ''' Filled by GetCloseData through CloseClass.CalParam; GetMidDeco works on whatever CloseClass
    ''' instance it is given rather than on this field.
    ''' </summary>
    Public clo As New CloseClass   '用于存储保温层的封闭区域获取函数中间量

    ''' <summary>
    ''' Real number of the wall layer; GetArcWallLabPs reads wall arcs from here. Methods with a
    ''' parameter named fno use the parameter instead.
    ''' </summary>
    Public fno As Integer = GetRealCNO(WallClass.QCNO)

    Public Overrides Sub Init()
    End Sub
    Public PenCodes As Integer() = Nothing

    ''' <summary>
    ''' The same fid is removed from fno, fno + 1 and fno + 2, matching how ChangeNameCPT and
    ''' CopyObj give a main object, its label and its text one shared fid.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
    ''' <summary>
    ''' Returns the GetWallType string of the wall that graphy runs along, or an empty string when
    ''' graphy is Nothing, nothing lies in its bounding rectangle, or no collinear wall is found.
    ''' Candidates from refFno + 1 and refFno + 2 inside that rectangle are merged into one list.
    ''' The first pass reads them from refFno + 1 and the second from refFno + 2, and the first
    ''' match returns at once.
    ''' </summary>
    Private Function GetDecoWalll(ByVal CadObj As CadCore, ByVal graphy As GraphicsBlock, ByVal fno As Integer) As String
        If (graphy Is Nothing) Then
            Return ""
        End If
        Dim refFno As Integer = 0
        refFno = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        Dim fids() As Integer = Nothing
        Dim mbr As MBRVar = New MBRVar
        LayerObjectClass.GetMbrValue(graphy, mbr)
        CadObj.GetLayerObj(refFno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        Dim fids2() As Integer = Nothing
        CadObj.GetLayerObj(refFno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids2, True)
        Dim allfids() As Integer = Nothing
        ComponentMath.Getfids(fids, fids2, allfids)
        If (allfids Is Nothing) Then
            Return ""
        End If
        Dim rec As GraphyRec = New GraphyRec
        Dim _graphy As GraphicsBlock = Nothing
        Dim i As Integer = 0
        Dim findfid As Integer = 0
        For i = 0 To allfids.Length - 1
            _graphy = CadObj.GetObjValue(refFno + 1, allfids(i), rec)
            ' The gate tests the pen code of the input graphy, not the candidate. For any other
            ' input pen code the whole first pass is skipped, and only the refFno + 2 pass below
            ' can match.
            If (graphy.PenCode = 5 Or graphy.PenCode = 6) Then
                '同一条 线 在胖 和瘦图层 避免有 这种线
                If (rec.type = -1) Then
                    ' Both objects are cast to PolyLineBlock without a type check here, and only
                    ' their first two points are compared, so just the first segment of each line
                    ' decides collinearity.
                    If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                        ' A collinear type -1 object is not returned itself. The search restarts
                        ' inside its own rectangle to find a wall next to it, trying refFno + 1
                        ' first and refFno + 2 only when that finds nothing.
                        LayerObjectClass.GetMbrValue(_graphy, mbr)
                        Dim wallfids1() As Integer = Nothing
                        CadObj.GetLayerObj(refFno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, wallfids1, True)
                        If (wallfids1 Is Nothing) Then
                            CadObj.GetLayerObj(refFno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, wallfids1, True)
                            If (wallfids1 Is Nothing) Then
                                Continue For
                            Else
                                For j As Integer = 0 To wallfids1.Length - 1
                                    ' The type is read from the record of that fid on refFno
                                    ' itself, not on the layer where the fid was found; the first
                                    ' fid whose type is not -1 wins.
                                    CadObj.GetRecByfid(refFno, wallfids1(j), rec)
                                    If (rec.type <> -1) Then
                                        findfid = wallfids1(j)
                                        refFno = refFno + 2
                                        Return GetWallType(CadObj, refFno, findfid)
                                    End If
                                Next
                            End If
                        Else
                            For j As Integer = 0 To wallfids1.Length - 1
                                CadObj.GetRecByfid(refFno, wallfids1(j), rec)
                                ' Types -1 and 0 are skipped; the first other type decides, and
                                ' its layer is reported as refFno + 1.
                                If (rec.type = -1 Or rec.type = 0) Then
                                    Continue For
                                Else
                                    findfid = wallfids1(j)
                                    refFno = refFno + 1
                                    Return GetWallType(CadObj, refFno, findfid)
                                End If
                            Next
                        End If
                    End If
                Else
                    If (TypeOf graphy Is PolyLineBlock AndAlso TypeOf _graphy Is PolyLineBlock) Then
                        If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                            findfid = allfids(i)
                            refFno = refFno + 1
                            Return GetWallType(CadObj, refFno, findfid)
                        End If
                    End If
                End If
            End If
        Next
        ' Second pass, with no pen-code gate and no record check: the first candidate on refFno +
        ' 2 that is collinear with graphy is taken.
        For i = 0 To allfids.Length - 1
            _graphy = CadObj.GetObjValue(refFno + 2, allfids(i))
            If (TypeOf graphy Is PolyLineBlock AndAlso TypeOf _graphy Is PolyLineBlock) Then
                If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                    findfid = allfids(i)
                    refFno = refFno + 2
                    Return GetWallType(CadObj, refFno, findfid)
                End If
            End If
        Next

        Return ""
    End Function
    ''' <summary>
    ''' Retypes each fid by rebuilding it. The main object, its label and its text are read from the
    ''' three real layers and re-added under a new record carrying the new type, caption, pen code
    ''' and a fresh fid; then the old fid is deleted from all three layers. A fid with no main
    ''' object is skipped entirely, even if a label or text exists for it.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        If (fids Is Nothing) Then Return
        For i As Integer = 0 To fids.Length - 1
            Dim _GraphyRec As New GraphyRec
            Dim graphy As GraphicsBlock = CadObj.GetObjValue(RealBWCNO, fids(i), _GraphyRec)
            Dim Labgraphy As GraphicsBlock = CadObj.GetObjValue(RealBWLabCNO, fids(i))
            Dim fontGraphy As GraphicsBlock = CadObj.GetObjValue(RealBWFCNO, fids(i))
            If (graphy Is Nothing) Then Continue For
            _GraphyRec.type = type
            ' One new fid is shared by the main object, its label and its text, so Delete can
            ' later remove all three by it.
            _GraphyRec.fid = ProjFid.NextVal
            ' Computed from the old fid, which still exists because Delete runs only at the end of
            ' this iteration.
            _GraphyRec.status = LayParamClass.EditLayParam(CadObj, RealBWCNO, fids(i))
            _GraphyRec.caption = DBOperationClass.GetNameByType(type)
            graphy.PenCode = DBOperationClass.GetLayPenCode(type)
            Me.AddGraphy(graphy, RealBWCNO, _GraphyRec)
            If (Labgraphy IsNot Nothing) Then
                ' The label takes the new pen code of the main object, so both match the new type.
                Labgraphy.PenCode = graphy.PenCode
                Me.AddGraphy(Labgraphy, RealBWLabCNO, _GraphyRec)
            End If
            If (fontGraphy IsNot Nothing) Then
                ' The text is re-created at the old text's position and angle and keeps the old
                ' text's pen code rather than the new one.
                Dim Pt As New PointDouble(DirectCast(fontGraphy, TextObjectBlock).X, DirectCast(fontGraphy, TextObjectBlock).Y)
                AddFont(RealBWFCNO, _GraphyRec, CadObj, Pt, DirectCast(fontGraphy, TextObjectBlock).Angle, fontGraphy.PenCode)
            End If
            Delete(RealBWCNO, fids(i))
        Next

    End Sub
    ''' <summary>
    ''' Same wall search as the function above, but without the pen-code gate, and it reports the
    ''' match as a layer number and fid instead of a type string. On a match, wfno becomes the real
    ''' wall layer plus 1 or plus 2. If nothing matches, wfno stays at the real wall layer and wfid
    ''' keeps its incoming value; a Nothing graphy leaves both untouched.
    ''' </summary>
    Private Sub GetDecoWalll(ByVal graphy As GraphicsBlock, ByRef wfno As Integer, ByRef wfid As Integer)
        If (graphy Is Nothing) Then
            Return
        End If
        '检查该墙上是否加保温层   如果加则不标注，不加仍标注
        wfno = GetRealCNO(WallClass.QCNO)
        '通过面积检索范围内墙体
        Dim fids() As Integer = Nothing
        Dim fids2() As Integer = Nothing
        Dim mbr As MBRVar = New MBRVar
        GetMbrValue(graphy, mbr)
        CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids2, True)

        Dim allfids() As Integer = Nothing
        Getfids(fids, fids2, allfids)
        If (allfids Is Nothing) Then
            Return
        End If
        Dim rec As New GraphyRec
        Dim _graphy As GraphicsBlock = Nothing
        For i As Integer = 0 To allfids.Length - 1
            _graphy = CadObj.GetObjValue(wfno + 1, allfids(i), rec)
            ' A collinear type -1 object leads to a second search in its own rectangle, as in the
            ' function above; the type of each fid found there is read from the base wall layer
            ' record.
            If (rec.type = -1) Then
                If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                    '再判断所投影到的墙是否需要进行内粉刷调整
                    LayerObjectClass.GetMbrValue(_graphy, mbr)
                    Dim wallfids1() As Integer = Nothing
                    CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, wallfids1, True)
                    If (wallfids1 Is Nothing) Then
                        CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, wallfids1, True)
                        If (wallfids1 Is Nothing) Then
                            Continue For
                        Else
                            For j As Integer = 0 To wallfids1.Length - 1
                                CadObj.GetRecByfid(wfno, wallfids1(j), rec)
                                If (rec.type <> -1) Then
                                    wfid = wallfids1(j)
                                    ' The fid was found only on wfno + 2, so the reported layer is
                                    ' the plus-2 layer.
                                    wfno = wfno + 2
                                    Return
                                End If
                            Next
                        End If
                    Else
                        For j As Integer = 0 To wallfids1.Length - 1
                            CadObj.GetRecByfid(wfno, wallfids1(j), rec)
                            If (rec.type = -1 Or rec.type = 0) Then
                                Continue For
                            Else
                                wfid = wallfids1(j)
                                wfno = wfno + 1
                                Return
                            End If
                        Next
                    End If
                End If
            Else
                If (TypeOf graphy Is PolyLineBlock AndAlso TypeOf _graphy Is PolyLineBlock) Then
                    If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                        wfid = allfids(i)
                        wfno = wfno + 1
                        Exit Sub
                    End If
                End If
            End If

        Next
        ' Reached when the first pass found nothing; only straight candidates on wfno + 2 are
        ' tested, and the first collinear one is reported.
        For i As Integer = 0 To allfids.Length - 1
            _graphy = CadObj.GetObjValue(wfno + 2, allfids(i))
            If (TypeOf graphy Is PolyLineBlock AndAlso TypeOf _graphy Is PolyLineBlock) Then
                If (ComponentMath.IsLineCantionLine(DirectCast(_graphy, PolyLineBlock).ps(0), DirectCast(_graphy, PolyLineBlock).ps(1), DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), False)) Then
                    wfid = allfids(i)
                    wfno = wfno + 2
                    Exit Sub
                End If
            End If

        Next
        Return
    End Sub
    ''' <summary>
    ''' 获取线保温层标注点  标注位置为线中点
    ''' </summary>
    Public Sub GetLineWallLabPs(ByVal Fid As Integer, ByVal graphy As GraphicsBlock)
        ' Takes the wall at Fid on the real wall layer and falls back to graphy itself when that
        ' read gives no points, so graphy must then be a PolyLineBlock. Only the wall's first two
        ' points are used.
        Dim wallgraphy As New PolyLineBlock
        CadObj.GetObjValue(wallgraphy, GetRealCNO(WallClass.QCNO), Fid)
        If (wallgraphy Is Nothing OrElse wallgraphy.ps Is Nothing) Then
            wallgraphy = graphy
        End If
        Dim WallMidPs As New PointDouble
        WallMidPs.X = (wallgraphy.ps(0).X + wallgraphy.ps(1).X) / 2
        WallMidPs.Y = (wallgraphy.ps(0).Y + wallgraphy.ps(1).Y) / 2
        Dim wallAngle As Double = GetLineAngle(wallgraphy.ps(0), wallgraphy.ps(1))

        Dim begPs As New PointDouble
        Dim endPs As New PointDouble
        graphy.GetBegEndPoint(begPs, endPs)

        Dim midPs As New PointDouble
        midPs.X = (begPs.X + endPs.X) / 2
        midPs.Y = (begPs.Y + endPs.Y) / 2
        '得到墙中点在保温线上的投影点
        Dim Preps As New PointDouble
        ' A point 1000 units from the wall midpoint along the wall's normal sets up a
        ' perpendicular line. Intersecting it with the line through graphy's ends gives the foot
        ' of the perpendicular from the wall midpoint onto graphy.
        Preps = GetExtendPt(WallMidPs, wallAngle + 90, 1000)
        Preps = GetTowLineIntersecPt(Preps, WallMidPs, begPs, endPs)
        ' The rotation becomes the direction from the wall midpoint to that foot plus 90. It flips
        ' by 180 when graphy lies on the other side of the wall, and the label triangle flips with
        ' it.
        wallAngle = GetLineAngle(WallMidPs, Preps) + 90

        '标注四个点
        IntWallLabPs(0) = midPs
        IntWallLabPs(1).X = midPs.X - 60
        ' 120 times cos(30 degrees) is about 103.92. With the 60 offsets in X, each corner lies
        ' 120 from the anchor and the corners lie 120 apart, giving an equilateral triangle of
        ' side 120 before rotation.
        IntWallLabPs(1).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(2).X = midPs.X + 60
        IntWallLabPs(2).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(3) = IntWallLabPs(0)

        ' With a four-element array this runs for indices 1 and 2 only. Index 3 was copied from
        ' index 0 before the loop, and both are the pivot, so neither needs turning.
        For i As Integer = 1 To IntWallLabPs.Length - 2

            RotatePoint(IntWallLabPs(i), wallAngle, IntWallLabPs(0))

        Next

    End Sub
    ''' <summary>
    ''' Label points for a bare segment: the anchor is its midpoint and the triangle is turned by
    ''' the segment's own angle. Swapping pt1 and pt2 turns it by 180 and puts it on the other side.
    ''' </summary>
    Public Sub GetLineWallLabPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim midPs As New PointDouble
        midPs.X = (pt1.X + pt2.X) / 2
        midPs.Y = (pt1.Y + pt2.Y) / 2
        Dim wallAngle As Double = GetLineAngle(pt1, pt2)

        wallAngle = GetLineAngle(pt1, pt2)

        '标注四个点
        IntWallLabPs(0) = midPs
        IntWallLabPs(1).X = midPs.X - 60
        IntWallLabPs(1).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(2).X = midPs.X + 60
        IntWallLabPs(2).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(3) = IntWallLabPs(0)

        For i As Integer = 1 To IntWallLabPs.Length - 2

            RotatePoint(IntWallLabPs(i), wallAngle, IntWallLabPs(0))

        Next

    End Sub
    ''' <summary>
    '''  得到圆弧保温层标注点 标注位置为弧中点
    ''' </summary>
    Public Sub GetArcWallLabPs(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double)
        Dim begPs As PointDouble = GetExtendPt(ori, sAng, r)
        Dim endPs As PointDouble = GetExtendPt(ori, eAng, r)
        ' The midpoint sits at the mean of the two angles on radius r; for sAng 30 and eAng 90 it
        ' lies at angle 60.
        Dim midPs As PointDouble = GetExtendPt(ori, (sAng + eAng) / 2, r)

        '标注四个点
        IntWallLabPs(0) = midPs
        IntWallLabPs(1).X = midPs.X - 60
        IntWallLabPs(1).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(2).X = midPs.X + 60
        IntWallLabPs(2).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0)
        IntWallLabPs(3) = IntWallLabPs(0)

        Dim ang As Double = 0.0
        ' The triangle turns by the tangent direction at the midpoint, which is the radial angle
        ' plus 90; in the example above that is 150.
        ang = (sAng + eAng) / 2 + 90
        For i As Integer = 1 To IntWallLabPs.Length - 2
            RotatePoint(IntWallLabPs(i), ang, IntWallLabPs(0))
        Next
    End Sub
    ''' <summary>
    ''' Label points for an arc. The anchor is the arc's midpoint, found from its bounding
    ''' rectangle, and the triangle is mirrored toward the wall arc at fid before being turned
    ''' toward the wall's centre.
    ''' </summary>
    Public Sub GetArcWallLabPs(ByVal fid As Integer, ByVal Graphy As GraphicsBlock)
        Dim wallArc As New ArcBlock
        GetArcObj(wallArc, fno, fid)
        Dim begPs As New PointDouble
        Dim endPs As New PointDouble
        Graphy.GetBegEndPoint(begPs, endPs)

        Dim midPs As New PointDouble
        Dim _currentRadius As Double
        midPs = New PointDouble
        '得到该弧的中点
        Dim startWallAng As Double
        Dim EndWallAng As Double
        ' The stored angles are mapped by subtracting from 360, which swaps start and end. For
        ' StartAng 30 and EndAng 120 the span becomes 240 to 330, and the midpoint is taken at
        ' 285.
        startWallAng = 360 - DirectCast(Graphy, ArcBlock).EndAng
        EndWallAng = 360 - DirectCast(Graphy, ArcBlock).StartAng
        ' Centre and radius both come from the arc's bounding rectangle through GetOriginPtByMbr
        ' and GetRadiusByMbr.
        midPs = GetExtendPt(GetOriginPtByMbr(Graphy.DblMbr), (startWallAng + EndWallAng) / 2, GetRadiusByMbr(Graphy.DblMbr))
        Dim R_flg As Integer = 0
        _currentRadius = GetRadiusByMbr(Graphy.DblMbr)  '保温弧的半径
        ' The wall arc read here replaces the one read above and is the one whose radius and
        ' centre are used below.
        GetArcObj(wallArc, Swalefno(fno, WallClass.QCNO), fid)
        Dim r_Wall As Double
        r_Wall = GetRadiusByMbr(wallArc.DblMbr)   '墙体的半径

        ' R_flg is -1 when the arc is larger than the wall arc and 1 otherwise, equal radii
        ' included. It flips the corners' Y offset, so the triangle opens toward the other side
        ' before rotation.
        If (_currentRadius > r_Wall) Then    '比较两者圆弧的半径
            R_flg = -1
        Else
            R_flg = 1
        End If
        '标注四个点
        IntWallLabPs(0) = midPs
        IntWallLabPs(1).X = midPs.X - 60
        IntWallLabPs(1).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0) * R_flg
        IntWallLabPs(2).X = midPs.X + 60
        IntWallLabPs(2).Y = midPs.Y + 120 * Math.Cos(Math.PI / 6.0) * R_flg
        IntWallLabPs(3) = IntWallLabPs(0)

        Dim ang As Double = 0.0
        ' The angle is the direction from the anchor to the wall arc's centre, minus 270.
        ang = GetLineAngle(midPs, GetOriginPtByMbr(wallArc.DblMbr)) - 270
        For i As Integer = 1 To IntWallLabPs.Length - 2

            RotatePoint(IntWallLabPs(i), ang, IntWallLabPs(0))

        Next
    End Sub
    ''' <summary>
    ''' Copies the objects of one component type from paper yPaperId to paper mPaperId. The target's
    ''' three layers are first cleared for that type's pen code and InitLayer runs. After CopyCom,
    ''' FidsB and FidsW are read as parallel arrays, where FidsW(i) is the class type for the group
    ''' FidsB(i).
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        '删除
        Dim fnos(2) As Integer
        fnos(0) = CadObj.GetRealFno(mPaperId, BaoWenClass.BWCNO)
        fnos(1) = CadObj.GetRealFno(mPaperId, BaoWenClass.BWLABCNO)
        fnos(2) = CadObj.GetRealFno(mPaperId, BaoWenClass.BWFCNO)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ClearLayer(fnos, penCode, CadObj)
        '建表
        InitLayer("墙体保温", mPaperId)
        Dim FidsB As Integer() = Nothing
        Dim FidsW As Integer() = Nothing
        CopyCom(yPaperId, mPaperId, comptype, FidsB, FidsW)
        Dim yFno As Integer = 0
        Dim mfno As Integer = 0
        yFno = CadObj.GetRealFno(yPaperId, BaoWenClass.BWCNO)
        mfno = CadObj.GetRealFno(mPaperId, BaoWenClass.BWCNO)
        If (FidsB Is Nothing) Then
            Exit Sub
        End If
        For i As Integer = 0 To FidsB.Length - 1
            Dim fids() As Integer = Nothing
            ' Source objects are those on the main layer whose field 2 equals FidsB(i); a group
            ' with none is skipped.
            CadObj.GetFidsByField(yFno, fids, 2, FidsB(i))
            If (fids Is Nothing OrElse fids.Length = 0) Then
                Continue For
            End If
            Dim _classType As Integer = 0
            _classType = FidsW(i)
            Dim rec As New GraphyRec
            rec.caption = DBOperationClass.GetNameByType(_classType)
            rec.type = _classType
            ' One record is reused for the whole group: caption and type stay fixed, while fid and
            ' status are replaced for each object.
            For j As Integer = 0 To fids.Length - 1
                Dim fid As Integer = fids(j)
                ' Each copied object gets a fresh fid, and its label and text are appended under
                ' the same record, so the trio keeps one shared fid on the target paper.
                Dim newFid As Integer = ProjFid.NextVal
                Dim status As Integer = LayParamClass.EditLayParam(CadObj, yFno, fid, 0.0, 0.0)
                rec.fid = newFid
                rec.status = status
                Dim _graphy As GraphicsBlock = CadObj.GetObjValue(yFno, fid)
                If (_graphy Is Nothing) Then
                    Continue For
                End If
                If (_graphy IsNot Nothing) Then
                    CadObj.AppendObject(mfno, _graphy, rec)
                End If
                ' Label and text are read and written at +1 and +2 from the main layer numbers,
                ' the same offset convention Delete uses.
                _graphy = CadObj.GetObjValue(yFno + 1, fid)
                If (_graphy IsNot Nothing) Then
                    CadObj.AppendObject(mfno + 1, _graphy, rec)
                End If
                _graphy = CadObj.GetObjValue(yFno + 2, fid)
                If (_graphy IsNot Nothing) Then
                    CadObj.AppendObject(mfno + 2, _graphy, rec)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Maps a wall to a coarse type string. Fid -1 gives 砼墙 without any lookup, record type 0 gives
    ''' 0墙, and otherwise the class name for the type decides. Three class names collapse to 砼墙 and
    ''' four to 砖墙, 栏板 maps to itself, and 幕墙 falls through like any unknown name to an empty
    ''' string.
    ''' </summary>
    Private Function GetWallType(ByVal cadobj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As String
        If (fid = -1) Then
            Return "砼墙"
        End If
        Dim wallType As Integer = 0
        Dim rec As GraphyRec = New GraphyRec

        cadobj.GetRecByfid(fno, fid, rec)
        wallType = rec.type
        If (wallType = 0) Then
            Return "0墙"
        End If
        Dim className As String = DBOperationClass.GetClassName(wallType)
        Select Case className
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return "栏板"
            Case "幕墙"

            Case Else

        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Finds, among the fids on layer fno, the line or arc crossed by the horizontal line through
    ''' pt whose crossing lies left of pt by at least minLength and closest to it; refid and
    ''' minLength return the winner and its distance. refid is not reset here, so callers must pass
    ''' 0, as GetMidDeco does. A nonzero start with no match can leave minLength at Double.MaxValue.
    ''' </summary>
    Public Sub GetOrderLine(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByRef minLength As Double, ByRef refid As Integer)
        Dim fid As Integer = 0
        Dim graphy As GraphicsBlock = Nothing
        Dim curpt As PointDouble = pt
        Dim tagPs As PointDouble = curpt
        ' tagPs lies 5000 to the right of pt at the same Y, so the test line is horizontal.
        tagPs.X = tagPs.X + 5000
        Dim rec As GraphyRec
        Dim minD As Double = Double.MaxValue
        For f As Integer = 0 To fids.Length - 1
            fid = fids(f)
            graphy = CadObj.GetObjValue(fno, fid)
            If (graphy Is Nothing) Then
                Continue For
            End If
            Dim ps As PointDouble = Nothing
            ps = New PointDouble
            If (TypeOf graphy Is PolyLineBlock) Then
                ps = GetTowLineIntersecPt(DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), curpt, tagPs)
                If Not (IsBreakLine(DirectCast(graphy, PolyLineBlock).ps(0), DirectCast(graphy, PolyLineBlock).ps(1), ps)) Then
                    Continue For
                End If
                ' The distance is pt.X minus the crossing's X. For pt.X 1000 and crossings at 800
                ' and 400 with minLength 0, the distances are 200 and 600, so the fid at 800 wins
                ' and minLength becomes 200. A crossing right of pt gives a negative distance and
                ' never qualifies while minLength is at least 0.
                If (pt.X - ps.X >= minLength) Then
                    If (pt.X - ps.X < minD) Then
                        minD = pt.X - ps.X
                        refid = fid
                    End If
                End If
            ElseIf (TypeOf graphy Is ArcBlock) Then
                Dim pss() As PointDouble = Nothing
                Dim oriPt As PointDouble = GetOriginPtByMbr(graphy.DblMbr)
                Dim radius As Double = GetRadiusByMbr(graphy.DblMbr)
                ' Same 360-minus mapping with swapped ends as in GetArcWallLabPs; every crossing
                ' within the arc's span is tested.
                Dim eang As Double = 360 - DirectCast(graphy, ArcBlock).EndAng
                Dim sang As Double = 360 - DirectCast(graphy, ArcBlock).StartAng
                GetArcLineIntersectPt(curpt, tagPs, oriPt, radius, eang, sang, pss)
                If (pss Is Nothing) Then
                    Continue For
                End If
                For k As Integer = 0 To pss.Length - 1
                    If (IsBreakArc(oriPt, radius, eang, sang, pss(k))) Then

                        ps = pss(k)
                        If ((pt.X - ps.X) >= minLength) Then
                            If (pt.X - ps.X < minD) Then
                                minD = pt.X - ps.X
                                refid = fid
                            End If
                        End If

                    End If
                Next
            End If
        Next
        ' No qualifying crossing was found, so minLength is left as passed.
        If (refid = 0) Then
            Return
        End If
        rec = New GraphyRec
        CadObj.GetRecByfid(fno, refid, rec)
        ' A wall with a nonzero record type is returned straight away; type 0 goes on to the
        ' end-point handling below.
        If (rec.type <> 0) Then
            minLength = minD
            Return
        End If
        Dim wallGraphy As GraphicsBlock = CadObj.GetObjValue(fno, refid)
        Dim wallps As PointDouble
        Dim wallps2 As PointDouble
        Dim newPs As PointDouble
        If (wallGraphy Is Nothing) Then
            Return
        End If
        wallGraphy.GetBegEndPoint(wallps, wallps2)
        ' The end with the larger Y is chosen, or on equal Y the one with the smaller X. Ends
        ' (0,500) and (0,100) give (0,500); ends (300,0) and (100,0) give (100,0).
        If (wallps.Y > wallps2.Y) Then
            newPs = wallps
        ElseIf (wallps.Y < wallps2.Y) Then
            newPs = wallps2
        Else
            If (wallps.X < wallps2.X) Then
                newPs = wallps
            Else
                newPs = wallps2
            End If
        End If
        Dim pt1 As PointDouble = LayerObjectClass.GetNeedLQPt(CadObj, wallGraphy, fno, newPs, True)
        ' The wall is read again after GetNeedLQPt, before its ends are compared with the returned
        ' point.
        wallGraphy = CadObj.GetObjValue(fno, refid)
        wallGraphy.GetBegEndPoint(wallps, wallps2)
        If (IsSamePoint(wallps, pt1) Or IsSamePoint(wallps2, pt1)) Then
            refid = refid
            minLength = minD
            Exit Sub
        End If
        refid = refid
        minLength = minD

    End Sub
    ''' <summary>
    ''' False for record types 0 and -1 and for class 栏杆; any other type, an unknown class name
    ''' included, gives True.
    ''' </summary>
    Private Function IsNeedDecoWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        If (rec.type = 0) Then
            Return False
        ElseIf (rec.type = -1) Then
            Return False
        End If
        Dim className As String = DBOperationClass.GetClassName(rec.type)
        Select Case className
            Case "栏杆"
                Return False
            Case Else
                Return True
        End Select
    End Function
    Public Function IsSameGraphy(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        Return LayerObjectClass.IsSameGraphy(obj1, obj2)
    End Function
    ''' <summary>
    ''' True when any object on the real main layer inside Graphy's bounding rectangle has one of
    ''' four pen codes and overlaps Graphy as OverlayClass.IsOverLineGraphy judges. The four codes
    ''' are those for 砼墙内保温 and 砖墙内保温, or either plus 1. Nothing input gives False.
    ''' </summary>
    Public Function IsBWCLineCoincide(ByVal Graphy As GraphicsBlock) As Boolean
        If (Graphy Is Nothing) Then Return False
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim Objs() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealBWCNO, Objs)
        If Objs IsNot Nothing Then
            Dim Lay1 As Integer = DBOperationClass.GetLayPenCode("砼墙内保温")
            Dim Lay2 As Integer = DBOperationClass.GetLayPenCode("砖墙内保温")
            For Each Obj As GraphicsBlock In Objs
                If (Obj.PenCode = Lay1 Or Obj.PenCode = Lay1 + 1 Or Obj.PenCode = Lay2 Or Obj.PenCode = Lay2 + 1) Then

                    If (OverlayClass.IsOverLineGraphy(Obj, Graphy)) Then
                        Return True
                    End If
                End If

            Next
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Keeps the first occurrence of each point in order, so A, B, A, C becomes A, B, C. Every
    ''' point is compared with all earlier ones, so cost grows with the square of the count. ps must
    ''' hold at least one point, since ps(0) is read before any check.
    ''' </summary>
    Public Sub DeleteSame(ByRef ps() As PointDouble)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim newps(0) As PointDouble
        newps(0) = ps(0)
        For i = 1 To ps.Length - 1
            Dim tag As Boolean = True
            For j = 0 To i - 1
                If (IsSamePoint(ps(i), ps(j))) Then
                    tag = False
                    Exit For
                End If
            Next
            If (tag) Then
                ' Grows the result by one slot for each kept point.
                ReDim Preserve newps(newps.Length)
                newps(newps.Length - 1) = ps(i)
            End If
        Next
        ps = newps
    End Sub
    ''' <summary>
    ''' True when the arrays have the same length and every point of ps1 has some match in ps2.
    ''' Counts are not compared, so A, A, B against A, B, B gives True, and two empty arrays give
    ''' True.
    ''' </summary>
    Public Function IsSamePoints(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble) As Boolean
        If (ps1.Length <> ps2.Length) Then
            Return False
        End If
        Dim i As Integer = 0
        Dim j As Integer = 0
        For i = 0 To ps1.Length - 1
            For j = 0 To ps2.Length - 1
                If (IsSamePoint(ps1(i), ps2(j))) Then
                    Exit For
                End If
            Next
            ' When the inner loop ends without Exit For, j has stepped to ps2.Length, past the
            ' last index, which marks a point of ps1 with no match.
            If (j > ps2.Length - 1) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Fills the passed CloseClass from layer fno. The parameter shadows the clo field, so the
    ''' field changes only when it is the argument.
    ''' </summary>
    Public Sub GetCloseData(ByRef clo As CloseClass, ByVal fno As Integer)
        clo.CalParam(CadObj, fno)
    End Sub
    ''' <summary>
    ''' Searches outward from Pt in square boxes of half-width 3000, 6000 and so on up to 30000,
    ''' over at most ten rounds. Each round takes the objects on fno in the box, lets GetOrderLine
    ''' pick the nearest crossing to the left, and asks clo for the closed area through that fid.
    ''' Returns True with cPs and RecPs set at the first non-empty area, or False when a layer query
    ''' fails or all ten rounds find none.
    ''' </summary>
    Public Function GetMidDeco(ByVal clo As CloseClass, ByVal fno As Integer, ByVal Pt As PointDouble, ByRef cPs As Collection, ByRef RecPs As Collection) As Boolean

        Dim cPts As Collection = Nothing
        Dim dist As Double = 0.0
        Dim Recs As Collection = Nothing
        dist = 0
        Dim fids() As Integer = Nothing
        Dim findFid As Integer = 0
        Dim i As Integer = 1
        Do While (True)
            Dim mbr As MBRVar = New MBRVar
            GetMbr(Pt, 3000 * i, mbr)
            '获取pt的附近图元
            fids = Nothing
            Dim b As Boolean = Me.CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            If (Not b) Then
                Exit Do
            End If
            If (fids Is Nothing OrElse fids.Length = 0) Then

            Else
                findFid = 0
                ' dist carries over between rounds, so once a fid has been found, later rounds
                ' only take crossings at least that far from Pt. findFid is reset to 0 first
                ' because GetOrderLine does not reset it.
                Me.GetOrderLine(Pt, fno, fids, dist, findFid)
                If (findFid <> 0) Then
                    clo.GetCloseAreaByPt(CadObj, fno, findFid, Pt, cPts, Recs)
                    If (Not cPts Is Nothing AndAlso cPts.Count <> 0) Then
                        cPs = cPts
                        RecPs = Recs
                        ' clo is passed ByVal, so this clears only the local reference, not the
                        ' caller's.
                        clo = Nothing
                        Return True
                    End If
                End If
            End If

            i = i + 1
            If (i > 10) Then
                Exit Do
            End If
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Builds a square of side 2 × Width centred on pt: pt (100, 200) with Width 3000 gives X from
    ''' -2900 to 3100 and Y from -2800 to 3200.
    ''' </summary>
    Public Sub GetMbr(ByVal pt As PointDouble, ByVal Width As Integer, ByRef mbr As MBRVar)

        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width

        mbr.YMin = pt.Y - Width


        mbr.YMax = pt.Y + Width

    End Sub
    ''' <summary>
    ''' The same filters are applied to the main, label-text and label layers, each with True.
    ''' </summary>
    Public Sub SetVisible(ByVal filters() As Integer)
        LayerVisibleClass.SetLayerVisible(CadObj, RealBWCNO, filters, True)
        LayerVisibleClass.SetLayerVisible(CadObj, RealBWFCNO, filters, True)
        LayerVisibleClass.SetLayerVisible(CadObj, RealBWLabCNO, filters, True)
    End Sub

End Class
