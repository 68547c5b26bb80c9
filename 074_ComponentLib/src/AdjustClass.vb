' Splits wall geometry where a newly drawn straight wall meets existing walls on a group of CAD
' layers. InitAdjust stores the CAD object, the layer numbers and the wall type, SetLineValue
' supplies the new wall's end points, and LineBreak then loads each object found near the new wall
' into parallel arrays. Straight pieces take two points per entry in MediPs, InnerPs and OuterPs,
' with one fid and type per pair in SelectFids and SelectTypes; arcs take one entry each in the
' five arc arrays. A fid of -1 marks geometry not yet in the drawing. The Save helpers cut an
' entry at a cross point and append the remainder, and the IsNeed functions report which ends of
' an old piece survive.
Imports CadLib

Partial Public Class AdjustClass
    Inherits BaseComponet
    ''' <summary>
    ''' End points of the new straight wall, filled by SetLineValue; LineBreak reads rPS(0) and
    ''' rPS(1), so SetLineValue must run first.
    ''' </summary>
    Public rPS() As PointDouble = Nothing
    ''' <summary>
    ''' Middle lines of straight pieces, two points per piece: piece k sits at indexes 2k and 2k+1,
    ''' and its fid and type at SelectFids(k) and SelectTypes(k).
    ''' </summary>
    Public MediPs() As PointDouble = Nothing
    Public InnerPs() As PointDouble = Nothing
    Public OuterPs() As PointDouble = Nothing
    Public SelectTypes() As Integer = Nothing
    Public SelectFids() As Integer = Nothing
    ''' <summary>
    ''' Arc arrays hold one entry per arc, index-aligned with ArcSelectFids and ArcSelectTypes.
    ''' </summary>
    Public MidArcs() As ArcShape = Nothing
    Public IntArcs() As ArcShape = Nothing
    Public OutArcs() As ArcShape = Nothing
    Public ArcSelectFids() As Integer = Nothing
    Public ArcSelectTypes() As Integer = Nothing
    Public rArcs As New ArcShape
    Public CrossPS As New ArrayList
    ''' <summary>
    ''' Runs parallel to CrossPS: CrossFid(p) collects the fids that meet at CrossPS(p).
    ''' </summary>
    Public CrossFid() As Collection = Nothing
    Public fno As Integer = 0
    Public fno1 As Integer = 0
    Public fno2 As Integer = 0
    Public fno3 As Integer = 0
    Public type As Integer = 0

    ''' <summary>
    ''' Layers are consecutive: fno holds middle lines, fno1 inner lines and fno2 outer lines, as
    ''' read by the GetOld helpers; e.g. outfno 10 gives 10, 11, 12 and 13.
    ''' </summary>
    Public Sub InitAdjust(ByVal OutCadObj As CadCore, ByVal outtype As Integer, ByVal outfno As Integer, ByVal outPrjPath As String, ByVal outreckonObj As ReckonFormClass)
        CadObj = OutCadObj
        ProjectPath = outPrjPath
        ReckonObj = outreckonObj
        fno = outfno
        fno1 = outfno + 1
        fno2 = outfno + 2
        fno3 = outfno + 3
        type = outtype
    End Sub
    Public Sub SetLineValue(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        ReDim rPS(1)
        rPS(0) = pt1
        rPS(1) = pt2
    End Sub
    ''' <summary>
    ''' Stores the new arc in rArcs, with angles kept as given.
    ''' </summary>
    Public Sub SetArcValue(ByVal orig As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double)
        rArcs.OriginPt = orig
        rArcs.Radius = r
        rArcs.StartAngle = sAng
        rArcs.EndAngle = eAng
    End Sub
    ''' <summary>
    ''' Appends one arc entry by growing every arc array by one; ReDim Preserve X(X.Length) raises
    ''' the upper bound to the old length. A layer whose object is not found leaves its slot as
    ''' ReDim left it.
    ''' </summary>
    Private Sub GetOldArcInfoByfid(ByVal fid As Integer)
        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim IntArcs(0)
            ReDim OutArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)
            ReDim Preserve IntArcs(IntArcs.Length)
            ReDim Preserve OutArcs(OutArcs.Length)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        End If
        Dim rec1 As New GraphyRec

        CadObj.GetRecByfid(fno, fid, rec1)
        ArcSelectFids(ArcSelectFids.Length - 1) = fid
        ArcSelectTypes(ArcSelectTypes.Length - 1) = rec1.type

        Dim aBlk As New ArcBlock
        If CadObj.GetObjValue(aBlk, fno, fid) Then
            MidArcs(MidArcs.Length - 1).OriginPt = Func.ComponentMath.GetOriginPtByMbr(aBlk.DblMbr)
            MidArcs(MidArcs.Length - 1).Radius = Func.ComponentMath.GetRadiusByMbr(aBlk.DblMbr)
            ' Angles are mirrored, with start and end swapped so the sweep keeps its order; e.g.
            ' stored 30 to 90 becomes 270 to 330.
            MidArcs(MidArcs.Length - 1).StartAngle = 360 - aBlk.EndAng
            MidArcs(MidArcs.Length - 1).EndAngle = 360 - aBlk.StartAng
        End If
        If CadObj.GetObjValue(aBlk, fno1, fid) Then
            IntArcs(IntArcs.Length - 1).OriginPt = Func.ComponentMath.GetOriginPtByMbr(aBlk.DblMbr)
            IntArcs(IntArcs.Length - 1).Radius = Func.ComponentMath.GetRadiusByMbr(aBlk.DblMbr)
            IntArcs(IntArcs.Length - 1).StartAngle = 360 - aBlk.EndAng
            IntArcs(IntArcs.Length - 1).EndAngle = 360 - aBlk.StartAng
        End If
        If CadObj.GetObjValue(aBlk, fno2, fid) Then
            OutArcs(OutArcs.Length - 1).OriginPt = Func.ComponentMath.GetOriginPtByMbr(aBlk.DblMbr)
            OutArcs(OutArcs.Length - 1).Radius = Func.ComponentMath.GetRadiusByMbr(aBlk.DblMbr)
            OutArcs(OutArcs.Length - 1).StartAngle = 360 - aBlk.EndAng
            OutArcs(OutArcs.Length - 1).EndAngle = 360 - aBlk.StartAng
        End If
    End Sub
    ''' <summary>
    ''' Appends one straight piece: the point arrays grow by two and the fid and type arrays by one,
    ''' keeping the 2k and 2k+1 pairing. Only the first two polyline points are read.
    ''' </summary>
    Private Sub GetOldLineInfoByfid(ByVal fid As Integer)
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim InnerPs(1)
            ReDim OuterPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)
            ReDim Preserve InnerPs(InnerPs.Length + 1)
            ReDim Preserve OuterPs(OuterPs.Length + 1)
            ReDim Preserve SelectFids(SelectFids.Length)
            ReDim Preserve SelectTypes(SelectTypes.Length)
        End If
        Dim rec1 As New GraphyRec

        CadObj.GetRecByfid(fno, fid, rec1)
        SelectFids(SelectFids.Length - 1) = fid
        SelectTypes(SelectTypes.Length - 1) = rec1.type

        Dim pBlk As New PolyLineBlock

        If CadObj.GetObjValue(pBlk, fno, fid) Then
            MediPs(MediPs.Length - 2) = pBlk.ps(0)
            MediPs(MediPs.Length - 1) = pBlk.ps(1)
        End If
        If CadObj.GetObjValue(pBlk, fno1, fid) Then
            InnerPs(InnerPs.Length - 2) = pBlk.ps(0)
            InnerPs(InnerPs.Length - 1) = pBlk.ps(1)
        End If
        If CadObj.GetObjValue(pBlk, fno2, fid) Then
            OuterPs(OuterPs.Length - 2) = pBlk.ps(0)
            OuterPs(OuterPs.Length - 1) = pBlk.ps(1)
        End If

    End Sub

    ''' <summary>
    ''' Adds the new wall as a straight piece with fid -1 and the field type. The inner and outer
    ''' lines are the middle line shifted sideways by +WallPly and -WallPly through MoveByCross.
    ''' </summary>
    Private Sub CalNewLineInfo(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal WallPly As Integer)
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim InnerPs(1)
            ReDim OuterPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)
            ReDim Preserve InnerPs(InnerPs.Length + 1)
            ReDim Preserve OuterPs(OuterPs.Length + 1)
            ReDim Preserve SelectFids(SelectFids.Length)
            ReDim Preserve SelectTypes(SelectTypes.Length)
        End If
        SelectFids(SelectFids.Length - 1) = -1
        SelectTypes(SelectTypes.Length - 1) = type

        MediPs(MediPs.Length - 2) = pt1
        MediPs(MediPs.Length - 1) = pt2

        InnerPs(InnerPs.Length - 2) = pt1
        InnerPs(InnerPs.Length - 1) = pt2
        Func.ComponentMath.MoveByCross(InnerPs(InnerPs.Length - 2), InnerPs(InnerPs.Length - 1), WallPly)
        OuterPs(OuterPs.Length - 2) = pt1
        OuterPs(OuterPs.Length - 1) = pt2
        Func.ComponentMath.MoveByCross(OuterPs(OuterPs.Length - 2), OuterPs(OuterPs.Length - 1), -WallPly)

    End Sub

    ''' <summary>
    ''' Adds a new arc with fid -1. Offsets act on the radius; e.g. radius 3000 and WallPly 100 give
    ''' an inner radius of 2900 and an outer radius of 3100. The type parameter hides the field of
    ''' the same name.
    ''' </summary>
    Private Sub CalNewArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal WallPly As Integer, ByVal type As Integer)
        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim IntArcs(0)
            ReDim OutArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)
            ReDim Preserve IntArcs(IntArcs.Length)
            ReDim Preserve OutArcs(OutArcs.Length)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        End If
        ArcSelectFids(ArcSelectFids.Length - 1) = -1
        ArcSelectTypes(ArcSelectTypes.Length - 1) = type

        MidArcs(MidArcs.Length - 1).OriginPt = OriginPt
        MidArcs(MidArcs.Length - 1).Radius = Radius
        MidArcs(MidArcs.Length - 1).StartAngle = StartAngle
        MidArcs(MidArcs.Length - 1).EndAngle = EndAngle
        IntArcs(IntArcs.Length - 1).OriginPt = OriginPt
        IntArcs(IntArcs.Length - 1).Radius = Radius - WallPly
        IntArcs(IntArcs.Length - 1).StartAngle = StartAngle
        IntArcs(IntArcs.Length - 1).EndAngle = EndAngle
        OutArcs(OutArcs.Length - 1).OriginPt = OriginPt
        OutArcs(OutArcs.Length - 1).Radius = Radius + WallPly
        OutArcs(OutArcs.Length - 1).StartAngle = StartAngle
        OutArcs(OutArcs.Length - 1).EndAngle = EndAngle
    End Sub
    ''' <summary>
    ''' Cuts the straight piece whose first point is at index at Crosspt. index must be even; e.g.
    ''' index 4 is piece 4 / 2 = 2, whose fid and type are copied to the new last entry.
    ''' </summary>
    Private Sub SaveOldLineInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
        ReDim Preserve SelectFids(SelectFids.Length)
        ReDim Preserve SelectTypes(SelectTypes.Length)
        ReDim Preserve MediPs(MediPs.Length + 1)
        ReDim Preserve InnerPs(InnerPs.Length + 1)
        ReDim Preserve OuterPs(OuterPs.Length + 1)

        SelectFids(SelectFids.Length - 1) = SelectFids(index / 2)
        SelectTypes(SelectTypes.Length - 1) = SelectTypes(index / 2)

        ' The old middle pair becomes start-to-cross, and the appended pair runs from the old end
        ' to the cross point.
        MediPs(MediPs.Length - 2) = MediPs(index + 1)
        MediPs(MediPs.Length - 1) = Crosspt
        MediPs(index + 1) = Crosspt
        ' Inner and outer pairs are not cut here: the appended entry gets the old pair with its
        ' ends swapped.
        InnerPs(InnerPs.Length - 2) = InnerPs(index + 1)
        InnerPs(InnerPs.Length - 1) = InnerPs(index)

        OuterPs(OuterPs.Length - 2) = OuterPs(index + 1)
        OuterPs(OuterPs.Length - 1) = OuterPs(index)

    End Sub
    ''' <summary>
    ''' Cuts arc index at the angle of Crosspt about the centre. The first part keeps the old start
    ''' and ends at that angle, and the appended part starts there and keeps the old end, on all
    ''' three arcs.
    ''' </summary>
    Private Sub SaveOldArcInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
        ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
        ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        ReDim Preserve MidArcs(MidArcs.Length)
        ReDim Preserve IntArcs(IntArcs.Length)
        ReDim Preserve OutArcs(OutArcs.Length)

        ArcSelectFids(ArcSelectFids.Length - 1) = ArcSelectFids(index)
        ArcSelectTypes(ArcSelectTypes.Length - 1) = ArcSelectTypes(index)

        MidArcs(MidArcs.Length - 1).OriginPt = MidArcs(index).OriginPt
        MidArcs(MidArcs.Length - 1).Radius = MidArcs(index).Radius
        Dim dAng As Double = Func.ComponentMath.GetLineAngle(Crosspt, MidArcs(index).OriginPt)
        ' An end above 360 means the arc passes zero degrees; lifting dAng by 360 keeps it between
        ' start and end, e.g. start 300, end 420, cross at 30 gives 390, splitting into 300 to 390
        ' and 390 to 420.
        If MidArcs(index).EndAngle > 360 Then
            If dAng < MidArcs(index).StartAngle Then
                dAng += 360
            End If
        End If

        MidArcs(MidArcs.Length - 1).StartAngle = dAng
        MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
        MidArcs(index).EndAngle = dAng

        IntArcs(IntArcs.Length - 1).OriginPt = IntArcs(index).OriginPt
        IntArcs(IntArcs.Length - 1).Radius = IntArcs(index).Radius
        IntArcs(IntArcs.Length - 1).StartAngle = dAng
        IntArcs(IntArcs.Length - 1).EndAngle = IntArcs(index).EndAngle
        IntArcs(index).EndAngle = dAng

        OutArcs(OutArcs.Length - 1).OriginPt = OutArcs(index).OriginPt
        OutArcs(OutArcs.Length - 1).Radius = OutArcs(index).Radius
        OutArcs(OutArcs.Length - 1).StartAngle = dAng
        OutArcs(OutArcs.Length - 1).EndAngle = OutArcs(index).EndAngle
        OutArcs(index).EndAngle = dAng
    End Sub
    ''' <summary>
    ''' Registers Fid at CrossPt. IndexOf finds an existing entry; otherwise ArrayList.Add returns
    ''' the new index, and CrossFid is grown to that index. A repeated Fid is added again.
    ''' </summary>
    Private Sub SaveCrossPSAndFid(ByVal CrossPt As PointDouble, ByVal Fid As Integer)

        Dim pos As Integer = CrossPS.IndexOf(CrossPt)
        If pos = -1 Then
            pos = CrossPS.Add(CrossPt)
            ReDim Preserve CrossFid(pos)
            CrossFid(pos) = New Collection
        End If
        CrossFid(pos).Add(Fid)
    End Sub

    ''' <summary>
    ''' Type 0 counts as a match, as does any type whose class name is one of the three wall class
    ''' names listed.
    ''' </summary>
    Public Function IsTWall(ByVal type As Integer) As Boolean
        If type = 0 Then Return True
        Dim ClassName As String = Func.DBOperationClass.GetClassName(type)
        If ClassName = "砼外墙" Or ClassName = "砼内墙" Or ClassName = "电梯井墙" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns which ends of straight piece i (its first point is at index i) survive the new wall:
    ''' 3 both, 2 only the second, 1 only the first, 0 neither.
    ''' </summary>
    Private Function IsNeedOldMediPsInRect(ByVal i As Integer, ByVal CrossPt As PointDouble, ByVal OldWallPly As Integer, ByVal CurWallPly As Integer) As Integer
        ' An old piece of a listed wall class met by a new wall of another class keeps both ends.
        If IsTWall(SelectTypes(i / 2)) And Not IsTWall(type) Then
            Return 3
        End If
        Dim bool0 As Boolean = True
        Dim bool1 As Boolean = True
        ' With zero thickness, an end lying on the cross point is dropped; otherwise each end is
        ' kept only when it lies outside the new wall's rectangle.
        If CurWallPly = 0 Then
            If Func.ComponentMath.IsSamePoint(MediPs(i), CrossPt) Then
                bool0 = False
            ElseIf Func.ComponentMath.IsSamePoint(MediPs(i + 1), CrossPt) Then
                bool1 = False
            Else
                Dim rpline1() As PointDouble = Nothing
                Dim rpline2() As PointDouble = Nothing
                Call GetIntOutLine(rpline1, rpline2, rPS(0), rPS(1), CurWallPly)
                If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), MediPs(i)) Then
                    bool0 = True
                Else
                    bool0 = False
                End If
                If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), MediPs(i + 1)) Then
                    bool1 = True
                Else
                    bool1 = False
                End If
            End If
        Else
            Dim rpline1() As PointDouble = Nothing
            Dim rpline2() As PointDouble = Nothing
            Call GetIntOutLine(rpline1, rpline2, rPS(0), rPS(1), CurWallPly)
            If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), MediPs(i)) Then
                bool0 = True
            Else
                ' An end inside the rectangle still survives when another piece shares it. The
                ' scan counts the point itself once, so a count of 2 means at least one other
                ' piece ends there. An end on the cross point is dropped.
                Dim SameFirstPtCount As Integer = 0
                If Func.ComponentMath.IsSamePoint(MediPs(i), CrossPt) Then
                    SameFirstPtCount = 0
                Else
                    For idx As Integer = 0 To MediPs.Length - 1
                        If Func.ComponentMath.IsSamePoint(MediPs(idx), MediPs(i)) Then
                            SameFirstPtCount += 1
                            If SameFirstPtCount = 2 Then Exit For
                        End If
                    Next
                End If

                If SameFirstPtCount >= 2 Then bool0 = True Else bool0 = False
            End If
            If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), MediPs(i + 1)) Then
                bool1 = True
            Else
                Dim SameSecondPtCount As Integer = 0
                If Func.ComponentMath.IsSamePoint(MediPs(i + 1), CrossPt) Then
                    SameSecondPtCount = 0
                Else
                    For idx As Integer = 0 To MediPs.Length - 1
                        If Func.ComponentMath.IsSamePoint(MediPs(idx), MediPs(i + 1)) Then
                            SameSecondPtCount += 1
                            If SameSecondPtCount = 2 Then Exit For
                        End If
                    Next
                End If

                If SameSecondPtCount >= 2 Then bool1 = True Else bool1 = False
            End If
        End If

        ' Both ends kept gives 3; otherwise the second end alone gives 2 and the first alone gives
        ' 1.
        If bool0 Then
            If bool1 Then
                Return 3
            End If
        End If
        If bool1 Then
            Return 2
        End If
        If bool0 Then
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Same return codes as IsNeedOldMediPsInRect, for arc i, using its two end points from
    ''' GetArcTowPs.
    ''' </summary>
    Private Function IsNeedOldMediPsInArc(ByVal i As Integer, ByVal CrossPt As PointDouble, ByVal OldWallPly As Integer, ByVal CurWallPly As Integer) As Integer
        Dim bool0 As Boolean = True
        Dim bool1 As Boolean = True
        Dim ps() As PointDouble = Nothing
        Func.ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ps)
        If Func.ComponentMath.IsSamePoint(ps(0), CrossPt) Then
            bool0 = False
        ElseIf Func.ComponentMath.IsSamePoint(ps(1), CrossPt) Then
            bool1 = False
        Else
            Dim rpline1() As PointDouble = Nothing
            Dim rpline2() As PointDouble = Nothing
            ' The rectangle tested against the arc ends spans the whole new line when neither new
            ' end lies on the old arc band (width OldWallPly). Otherwise it spans from the end
            ' that is off the band to CrossPt.
            If Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(0)) AndAlso Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(1)) Then
                Call GetIntOutLine(rpline1, rpline2, rPS(0), rPS(1), CurWallPly)
            ElseIf Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(0)) Then '第二个点在圆弧上
                Call GetIntOutLine(rpline1, rpline2, rPS(0), CrossPt, CurWallPly)
            ElseIf Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(1)) Then '第一个点在圆弧上
                Call GetIntOutLine(rpline1, rpline2, rPS(1), CrossPt, CurWallPly)
            Else
                ' Both new ends lie on the arc band, so 0 is returned and neither arc end is kept.
                Call Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(0))
                Call Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(1))
                Return 0
            End If
            If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), ps(0)) Then
                bool0 = True
            Else
                bool0 = False
            End If
            If Not Func.ComponentMath.IsVisibeInRect(rpline1(0), rpline1(1), rpline2(0), rpline2(1), ps(1)) Then
                bool1 = True
            Else
                bool1 = False
            End If
        End If

        If bool0 Then
            If bool1 Then
                Return 3
            End If
        End If
        If bool1 Then
            Return 2
        End If
        If bool0 Then
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Entry point after InitAdjust and SetLineValue. It first sets up the new wall alone as piece
    ''' 0 with fid -1, then searches the middle layer within the bounding box of its inner and outer
    ''' lines.
    ''' </summary>
    Public Sub LineBreak()
        ReDim SelectFids(0)
        ReDim SelectTypes(0)
        ReDim MediPs(1)
        ReDim InnerPs(1)
        ReDim OuterPs(1)

        SelectFids(0) = -1
        SelectTypes(0) = type

        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)
        Dim SelectCount As Integer
        Dim fid() As Integer
        Dim mbr As New MBRVar
        ' Half the wall thickness is the offset to each side. The Double result is rounded to
        ' Integer, half to even: 200 gives 100, and 25 gives 12.5, which becomes 12.
        SelectCount = GetPlyByType(type) / 2

        GetIntOutLine(InnerPs, OuterPs, rPS(0), rPS(1), SelectCount)

        Func.LayerObjectClass.GetMbrValue(InnerPs, OuterPs, mbr)

        fid = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fid, True)
        ' With nothing found, only the two new end points are recorded as cross points. The arrays
        ' keep only the new wall.
        If fid Is Nothing OrElse fid.Length = 0 Then
            CrossPS.Add(rPS(0))
            CrossPS.Add(rPS(1))
            Exit Sub
        End If

        ' Clearing these makes the GetOld helpers restart every array from Nothing, so found
        ' objects fill from index 0 and the new wall set up above is dropped.
        MediPs = Nothing
        MidArcs = Nothing

        For i As Integer = 0 To fid.Length - 1
            Dim dblB As GraphicsBlock = CadObj.GetObjValue(fno, fid(i))
            If dblB Is Nothing Then Continue For
            ' Polylines load as straight pieces; every other block type loads as an arc.
            If TypeOf dblB Is PolyLineBlock Then
                Call GetOldLineInfoByfid(fid(i))
            Else
                Call GetOldArcInfoByfid(fid(i))
            End If
        Next
        ' The three break passes run in this order on the arrays just loaded.
        Call OldLineBreakByLine(SelectCount)
        Call OldArcBreakByLine(SelectCount)
        Call NewLineBreak(SelectCount)
    End Sub

End Class
