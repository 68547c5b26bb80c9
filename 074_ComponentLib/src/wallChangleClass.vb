' Turns pairs of parallel drawn lines and pairs of concentric arcs into wall components whose
' thickness comes from a catalog list, and draws them. The caller sets paperid, calls Init, passes
' the inputs through SetProper, then calls Wchangle. Wchangle groups overlapping lines and pairs
' them into walls whose measured gap is within 5 units of an entry in widthcol. It then lengthens
' wall ends against blocks found on the layers in mcdFnos, and pairs arcs the same way. Each
' thickness is mapped to a catalog item and a per-paper instance through database queries, cached
' per run, before each wall is drawn.
Imports CadLib
Imports Func

''' <summary>
''' Draws through helpers and RealQCNO-family values inherited from WallClass. Its working state
''' lives in the fields below: SetProper replaces the inputs, and GetCpt_id fills the catalog values
''' on each run.
''' </summary>
Public Class wallChangleClass
    Inherits WallClass
    ''' <summary>
    ''' Catalog type name. GetCpt_id uses it as the query parameter, and Getins_id checks it to
    ''' decide whether a thickness property is also written for a newly created item.
    ''' </summary>
    Dim type As String
    ''' <summary>
    ''' Allowed thicknesses. Each measured gap or radius difference is snapped to an entry within 5
    ''' units. Entries are read through CInt, so they must convert to integers.
    ''' </summary>
    Dim widthcol As Collection
    ''' <summary>
    ''' Input line shapes. GetLinesWall1 and GetOtherLine remove entries as they consume them, and
    ''' SetProper stores the caller's reference, so the caller's collection shrinks as well.
    ''' </summary>
    Dim lines As Collection
    ''' <summary>
    ''' Input arc shapes. GetArcsWall removes both arcs of every pair it turns into a wall, and the
    ''' caller's collection shrinks with it.
    ''' </summary>
    Dim arcs As Collection
    ''' <summary>
    ''' Layer ids searched for neighbouring blocks when walls are joined or extended. When this is
    ''' Nothing or empty, UnionlineWall and ZuHelineWall return the walls unchanged.
    ''' </summary>
    Dim mcdFnos As Collection
    ''' <summary>
    ''' This and the next two fields are filled from the first row of GetCpt_id's query, then reused
    ''' by Getpubvalues and Getins_id. They hold nothing meaningful until that query succeeds.
    ''' </summary>
    Dim cpt_id As Integer
    Dim graphyType As Integer
    Dim prename As String
    ''' <summary>
    ''' Must be set before Init and Wchangle. Init resolves the RealQ values for this paper, and
    ''' every component instance is attached to it.
    ''' </summary>
    Public paperid As Integer
    ''' <summary>
    ''' Cache from thickness, stored as a string key, to instance id. Wchangle clears it at the
    ''' start of each run, so each thickness is looked up or created at most once per run.
    ''' </summary>
    Dim ins_idcol As New Collection

    ''' <summary>
    ''' Must run before Wchangle, because DrawCADWall there uses RealQCNO, which is only set here
    ''' from paperid.
    ''' </summary>
    Public Overrides Sub Init()
        RealQCNO = GetRealCNO(paperid, QCNO)
        RealQCNO1 = GetRealCNO(paperid, QCNO1)
        RealQCNO2 = GetRealCNO(paperid, QCNO2)
        RealQFCNO = GetRealCNO(paperid, QFCNO)
        InitLayer("墙,栏板(杆)", paperid)
    End Sub

    ''' <summary>
    ''' Stores references to the caller's collections, not copies, so later removals from lines and
    ''' arcs are visible to the caller.
    ''' </summary>
    Public Sub SetProper(ByVal type As String, ByVal widthcol As Collection, ByVal lines As Collection, ByVal arcs As Collection, ByVal MCDFnos As Collection)
        Me.type = type
        Me.widthcol = widthcol
        Me.lines = lines
        Me.arcs = arcs
        mcdFnos = MCDFnos
    End Sub

    ''' <summary>
    ''' Draws one wall per line pair and one per arc pair, each tied to an instance id for its
    ''' thickness. Pairing runs before GetCpt_id, so if the catalog lookup fails, lines and arcs
    ''' have already been consumed and nothing is drawn.
    ''' </summary>
    Public Sub Wchangle()
        Dim linslenil As Integer
        Dim arcslenil As Integer
        ' Each flag is 1 when its collection is absent or holds exactly one shape, which cannot
        ' form a pair. An empty collection sets the flag to 0, so the run stops only when both
        ' flags are 1.
        If lines IsNot Nothing Then
            If lines.Count <> 1 Then
                linslenil = 0
            Else
                linslenil = 1
            End If
        Else
            linslenil = 1
        End If
        If arcs IsNot Nothing Then
            If arcs.Count <> 1 Then
                arcslenil = 0
            Else
                arcslenil = 1
            End If
        Else
            arcslenil = 1
        End If
        ' And on two Integers is bitwise, so 1 And 1 gives 1, which converts to True. Any 0 gives
        ' False and the run continues.
        If (linslenil And arcslenil) Then
            Exit Sub
        End If
        ' Clearing the cache keeps instance ids from a previous run or paper out of this run.
        ins_idcol.Clear()
        Dim walllinecol1 As New Collection
        ' Line walls are built before arcs, and both are built before the catalog is queried.
        GetLinesWall1(walllinecol1)
        Dim walllinecol2 As New Collection
        GetArcsWall(walllinecol2)
        ' The catalog id, prefix and graphy type must be known before Getpubvalues and Getins_id
        ' can query or create items.
        If GetCpt_id() = False Then
            Exit Sub
        End If
        Dim wallcol As New Collection
        ' wallcol maps each thickness value already in the catalog (the key) to its item id.
        ' Getins_id adds new thicknesses to it during the loop.
        Getpubvalues(wallcol)
        Dim iv As Integer = 1
        ' Only straight walls get their ends extended against neighbouring blocks. Arc walls are
        ' drawn exactly as paired.
        UnionlineWall(walllinecol1)
        Dim wl As Wall
        Dim insid As Integer
        For iv = 1 To walllinecol1.Count
            wl = walllinecol1(iv)
            Dim size As Integer = wl.width
            ' insid is shared across iterations. Getins_id overwrites it for every wall, either
            ' from the cache or from a database lookup or insert.
            Getins_id(insid, size, wallcol)
            DrawCADWall(CType(walllinecol1(iv), Wall).pt0, CType(walllinecol1(iv), Wall).pt1, RealQCNO, insid)
        Next
        Dim ArcWL As WallArc
        For iv = 1 To walllinecol2.Count
            ArcWL = walllinecol2(iv)
            Dim size As Integer = ArcWL.width
            Getins_id(insid, size, wallcol)
            ' Arc walls use the same thickness-to-instance mapping as straight walls, so a line
            ' wall and an arc wall of equal width share one instance.
            DrawNewArcWall(ArcWL.originpt, ArcWL.radius, ArcWL.startAng, ArcWL.EndAng, insid)
        Next
    End Sub
    ''' <summary>
    ''' 合并墙
    ''' </summary>
    ''' <param name="walllinecol"></param>
    ''' <remarks></remarks>
    Private Sub ZuHelineWall(ByRef walllinecol As Collection)
        ' Merges walls of equal width that lie on one line within 3 units, when isComWallByDoor
        ' finds objects near both walls' footprints. Walls accumulate in walllinecols. A newcomer
        ' that merges takes the outermost two of the four endpoints, and the earlier entry it
        ' absorbed is removed.
        If walllinecol Is Nothing Then
            Exit Sub
        Else
            If walllinecol.Count = 0 Then
                Exit Sub
            End If
        End If
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim bInter As Boolean
        Dim mbr As New MBRVar
        Dim mbr1 As New MBRVar
        Dim pts() As PointDouble
        Dim pts1() As PointDouble
        Dim mcdLayerTileLayerid() As Integer = Nothing
        ' If mcdFnos is Nothing the method skips everything and walllinecol keeps the caller's
        ' collection.
        If mcdFnos IsNot Nothing Then
            If mcdFnos.Count = 0 Then Exit Sub
            Dim walllinecols As New Collection
            Dim wl0 As Wall
            Dim wl1 As Wall
            For i = 1 To walllinecol.Count
                wl0 = walllinecol(i)
                For j = 1 To walllinecols.Count
                    wl1 = walllinecols(j)
                    '同一条直线画出来的墙，
                    If wl0.width = wl1.width And IsOnTheSameLine(wl0.pt0, wl0.pt1, wl1.pt0, wl1.pt1) Then
                        ' Each footprint comes from the centreline shifted half the width to each
                        ' side. The bounding box of those four corners goes into mbr or mbr1.
                        ReDim pts(3)
                        ReDim pts1(3)
                        Dim pt0 As PointDouble = wl0.pt0
                        Dim pt1 As PointDouble = wl0.pt1
                        MoveByCross(pt0, pt1, wl0.width * 0.5)
                        pts(0) = pt0
                        pts(1) = pt1
                        pt0 = wl0.pt0
                        pt1 = wl0.pt1
                        MoveByCross(pt0, pt1, -wl0.width * 0.5)
                        pts(2) = pt0
                        pts(3) = pt1
                        GetMbrValue(pts, mbr)
                        pt0 = wl1.pt0
                        pt1 = wl1.pt1
                        MoveByCross(pt0, pt1, wl1.width * 0.5)
                        pts1(0) = pt0
                        pts1(1) = pt1
                        pt0 = wl1.pt0
                        pt1 = wl1.pt1
                        MoveByCross(pt0, pt1, -wl1.width * 0.5)
                        pts1(2) = pt0
                        pts1(3) = pt1
                        GetMbrValue(pts1, mbr1)
                        bInter = isComWallByDoor(mbr, mbr1)
                        If bInter = True Then
                            ReDim pts(3)
                            pts(0) = wl0.pt0
                            pts(1) = wl0.pt1
                            pts(2) = wl1.pt0
                            pts(3) = wl1.pt1
                            ' The merged wall runs from the first to the last of the four
                            ' endpoints as ordered by OrderClass.PtOrder, so it covers both
                            ' original walls and any gap between them.
                            OrderClass.PtOrder(pts)
                            wl0.pt0 = pts(0)
                            wl0.pt1 = pts(3)
                            walllinecols.Remove(j)
                        End If

                    End If
                Next
                walllinecols.Add(wl0)
            Next
            ' The caller's collection is replaced by the rebuilt one holding the merged walls.
            walllinecol = walllinecols
        End If
    End Sub
    ''' <summary>
    ''' 合并墙的头和尾
    ''' </summary>
    ''' <param name="walllinecol"></param>
    ''' <remarks></remarks>
    Private Sub UnionlineWall(ByRef walllinecol As Collection)
        ' For each wall, searches each mcdFnos layer for blocks inside the wall's footprint box.
        ' The start or end is lengthened by a polyline block's length, or by an adjoining
        ' polyline's length plus an arc's projected offset. bZu0 and bZu1 record that the start or
        ' end has moved, so each end moves at most once, and the search stops once both have.
        If walllinecol Is Nothing Then
            Exit Sub
        Else
            If walllinecol.Count = 0 Then
                Exit Sub
            End If
        End If
        ' When mcdFnos is Nothing the walls are left untouched. When it is empty the method
        ' returns early in the same way.
        If mcdFnos IsNot Nothing Then
            If mcdFnos.Count = 0 Then Exit Sub
            Dim i As Integer = 1
            Dim j As Integer = 1
            Dim bZu0 As Boolean
            Dim bZu1 As Boolean
            Dim mcdLayerTileLayerid() As Integer = Nothing
            Dim mbr As New MBRVar
            Dim mbr1 As New MBRVar
            Dim walllinecols As New Collection
            Dim wl As Wall
            For i = 1 To walllinecol.Count
                wl = walllinecol(i)
                '用墙的四个点去寻找
                Dim pts(3) As PointDouble
                ' Corner layout: pts(0)-pts(1) is the side offset by plus half the width and
                ' pts(2)-pts(3) the side offset by minus half. pts(0) and pts(2) sit at the pt0
                ' end, and pts(1) and pts(3) at the pt1 end.
                Dim pt0 As PointDouble = wl.pt0
                Dim pt1 As PointDouble = wl.pt1
                MoveByCross(pt0, pt1, wl.width * 0.5)
                pts(0) = pt0
                pts(1) = pt1
                pt0 = wl.pt0
                pt1 = wl.pt1
                MoveByCross(pt0, pt1, -wl.width * 0.5)
                pts(2) = pt0
                pts(3) = pt1
                ' ptss lists the corners around the rectangle and repeats the first one to close
                ' it.
                Dim ptss(4) As PointDouble
                ptss(0) = pts(0)
                ptss(1) = pts(1)
                ptss(2) = pts(3)
                ptss(3) = pts(2)
                ptss(4) = pts(0)
                Dim gra As GraphicsBlock = ConstructGraphy(ptss)
                ' mbr is computed once per wall from the unextended corners, so an end extended
                ' later in this loop does not move the search window.
                GetMbrValue(pts, mbr)
                bZu0 = False
                bZu1 = False
                For j = 1 To mcdFnos.Count
                    ' Corners are rebuilt from the current wl for each layer. An end extended on
                    ' an earlier layer therefore shifts the edge tests, while the search box stays
                    ' as first computed.
                    ReDim pts(3)
                    pt0 = wl.pt0
                    pt1 = wl.pt1
                    MoveByCross(pt0, pt1, wl.width * 0.5)
                    pts(0) = pt0
                    pts(1) = pt1
                    pt0 = wl.pt0
                    pt1 = wl.pt1
                    MoveByCross(pt0, pt1, -wl.width * 0.5)
                    pts(2) = pt0
                    pts(3) = pt1
                    Dim mcdLayerTileLayerid_ As Integer = mcdFnos(j)
                    ' The output array is reset before each query so an earlier layer's result
                    ' cannot be reused when nothing is found.
                    mcdLayerTileLayerid = Nothing
                    CadObj.GetLayerObj(mcdLayerTileLayerid_, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, mcdLayerTileLayerid, True)
                    If mcdLayerTileLayerid IsNot Nothing AndAlso mcdLayerTileLayerid.Length <> 0 Then
                        Dim hElement As Integer
                        For hElement = 0 To mcdLayerTileLayerid.Length - 1
                            Dim objb As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid_, mcdLayerTileLayerid(hElement))
                            ' A polyline's begin-to-end span is tested against the plus-half side
                            ' first. If that test passes but yields no intersection point, the
                            ' minus-half side is tried instead.
                            If TypeOf objb Is PolyLineBlock Then
                                Dim beg, endd As PointDouble
                                beg = New PointDouble
                                endd = New PointDouble
                                objb.GetBegEndPoint(beg, endd)
                                If Func.ComponentMath.IsParallel(endd, beg, pts(0), pts(1)) Then
                                    Dim ptint As PointDouble = GetTowLineIntersecPt(endd, beg, pts(0), pts(1))
                                    ' A resulting point equal to that side's pt0-end corner
                                    ' (pts(0) or pts(2)) extends the start. A point equal to the
                                    ' pt1-end corner (pts(1) or pts(3)) extends the end. The
                                    ' extension equals the block's begin-to-end distance.
                                    If IsPtDblNothing(ptint) Then
                                        '头
                                        If Func.ComponentMath.IsParallel(endd, beg, pts(2), pts(3)) Then
                                            ptint = GetTowLineIntersecPt(endd, beg, pts(2), pts(3))
                                            If IsPtDblNothing(ptint) = False Then
                                                If IsSamePoint(pts(2), ptint) Then
                                                    If bZu0 = True Then
                                                        ' Continue For here resumes the hElement loop with
                                                        ' the next block, so a further block matching an
                                                        ' already extended end is ignored.
                                                        Continue For
                                                    Else
                                                        bZu0 = True
                                                        ' The new start is GetExtendPt(wl.pt1, wl.pt0,
                                                        ' length), computed from the far end through the
                                                        ' current start and using the polyline's span
                                                        ' length.
                                                        wl.pt0 = GetExtendPt(wl.pt1, wl.pt0, CalcDistance(endd, beg))
                                                    End If
                                                ElseIf IsSamePoint(pts(3), ptint) Then
                                                    '尾
                                                    If bZu1 = True Then
                                                        Continue For
                                                    Else
                                                        bZu1 = True
                                                        wl.pt1 = GetExtendPt(wl.pt0, wl.pt1, CalcDistance(endd, beg))
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        If IsSamePoint(pts(0), ptint) Then
                                            '头
                                            If bZu0 = True Then
                                                Continue For
                                            Else
                                                bZu0 = True
                                                wl.pt0 = GetExtendPt(wl.pt1, wl.pt0, CalcDistance(endd, beg))
                                            End If
                                        ElseIf IsSamePoint(pts(1), ptint) Then
                                            '尾
                                            If bZu1 = True Then
                                                Continue For
                                            Else
                                                bZu1 = True
                                                wl.pt1 = GetExtendPt(wl.pt0, wl.pt1, CalcDistance(endd, beg))
                                            End If
                                        End If

                                    End If
                                Else
                                    ' When the first side fails the test, the minus-half side
                                    ' pts(2)-pts(3) is checked with the same start and end rules.
                                    If Func.ComponentMath.IsParallel(endd, beg, pts(2), pts(3)) Then
                                        Dim ptint As PointDouble = GetTowLineIntersecPt(endd, beg, pts(2), pts(3))
                                        If IsPtDblNothing(ptint) = False Then
                                            If IsSamePoint(pts(2), ptint) Then
                                                '头
                                                If bZu0 = True Then
                                                    Continue For
                                                Else
                                                    bZu0 = True
                                                    wl.pt0 = GetExtendPt(wl.pt1, wl.pt0, CalcDistance(endd, beg))
                                                End If
                                            ElseIf IsSamePoint(pts(3), ptint) Then
                                                '尾
                                                If bZu1 = True Then
                                                    Continue For
                                                Else
                                                    bZu1 = True
                                                    wl.pt1 = GetExtendPt(wl.pt0, wl.pt1, CalcDistance(endd, beg))
                                                End If
                                            End If

                                        End If

                                    End If
                                End If
                            ElseIf TypeOf objb Is ArcBlock Then
                                ' Arc branch: one arc endpoint must lie on the wall's centreline
                                ' and becomes bpt; otherwise the arc is skipped. The other
                                ' endpoint, epe, is the point an adjoining polyline must share.
                                Dim bpt As New PointDouble
                                Dim epe As New PointDouble
                                Dim mbrs As MBRVar
                                Dim beg, endd As New PointDouble
                                Dim ptm As New PointDouble
                                Dim dd As Double = 0
                                objb.GetBegEndPoint(beg, endd)
                                If IsOnLine(beg, wl.pt0, wl.pt1) Then
                                    bpt = beg
                                    epe = endd
                                ElseIf IsOnLine(endd, wl.pt0, wl.pt1) Then
                                    bpt = endd
                                    epe = beg
                                Else
                                    Continue For
                                End If

                                '投影
                                ptm = NormalLineInterSect(epe, wl.pt0, wl.pt1)
                                ' dd is the distance along the wall from bpt to epe's projection.
                                ' For a wall along X through (0,0), bpt (0,0) and epe (-300,400),
                                ' ptm is (-300,0) and dd is 300.
                                dd = CalcDistance(bpt, ptm)
                                mbrs = New MBRVar
                                GetMbrValue(objb, mbrs)
                                Dim arrId() As Integer = Nothing
                                ' A second query over the arc's own bounding box looks for
                                ' polylines touching the arc's far end.
                                CadObj.GetLayerObj(mcdLayerTileLayerid_, mbrs.XMin, mbrs.YMin, mbrs.XMax, mbrs.YMax, arrId, True)
                                If arrId Is Nothing OrElse arrId.Length = 0 Then Continue For
                                Dim pllb As Integer = 0
                                For Each pllb In arrId
                                    ' Skips the arc itself by comparing ids with the arc currently
                                    ' taken from the outer result.
                                    If pllb <> mcdLayerTileLayerid(hElement) Then
                                        Dim objbs As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid_, pllb)
                                        If TypeOf objbs Is PolyLineBlock Then
                                            Dim beg1, endd1 As PointDouble
                                            beg1 = New PointDouble
                                            endd1 = New PointDouble
                                            objbs.GetBegEndPoint(beg1, endd1)
                                            ' The polyline must start or end at epe and be
                                            ' parallel to the wall. If the wall's pt0 is bpt the
                                            ' start moves, otherwise the end. Example: a 500-long
                                            ' polyline with dd 300 gives an extension distance of
                                            ' 800.
                                            If IsSamePoint(beg1, epe) Or IsSamePoint(endd1, epe) Then
                                                '平行
                                                If Func.ComponentMath.IsParallel(beg1, endd1, wl.pt0, wl.pt1) Then
                                                    If IsSamePoint(wl.pt0, bpt) Then
                                                        '头
                                                        If bZu0 = True Then
                                                            ' Continue For here resumes the For Each over pllb,
                                                            ' not the block loop.
                                                            Continue For
                                                        Else
                                                            bZu0 = True
                                                            wl.pt0 = GetExtendPt(wl.pt1, wl.pt0, CalcDistance(beg1, endd1) + dd)
                                                        End If
                                                    Else
                                                        '尾
                                                        If bZu1 = True Then
                                                            Continue For
                                                        Else
                                                            bZu1 = True
                                                            wl.pt1 = GetExtendPt(wl.pt0, wl.pt1, CalcDistance(beg1, endd1) + dd)
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                Next

                            End If
                            ' Stops scanning blocks of this layer once both ends have moved.
                            If bZu0 AndAlso bZu1 Then Exit For

                        Next

                        ' Both ends are fixed, so the remaining layers are not queried.
                        If bZu0 AndAlso bZu1 Then Exit For
                    End If
                Next
                ' wl is added after any changes to its ends. The rebuilt collection replaces the
                ' input, so the caller sees the adjusted walls.
                walllinecols.Add(wl)
            Next
            walllinecol = walllinecols
        End If

    End Sub

    Private Function isComWallByDoor(ByVal mbr As MBRVar, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble) As Boolean
        For j2 As Integer = 1 To mcdFnos.Count
            Dim mcdLayerTileLayerid As Integer = mcdFnos(j2)
            Dim mcdLayerTileLayerids() As Integer = Nothing
            Dim mcdLayerTileLayerid_s() As Integer = Nothing
            CadObj.GetLayerObj(mcdLayerTileLayerid, mbr.XMin - 20, mbr.YMin - 20, mbr.XMax + 20, mbr.YMax + 20, mcdLayerTileLayerids, True)
            If mcdLayerTileLayerids Is Nothing OrElse mcdLayerTileLayerids.Length = 0 Then
                Continue For
            End If
            If mcdLayerTileLayerid_s Is Nothing OrElse mcdLayerTileLayerid_s.Length = 0 Then
                Continue For
            End If
            For j As Integer = 0 To mcdLayerTileLayerids.Length - 1
                Dim objb As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid, mcdLayerTileLayerids(j))
                For k As Integer = 0 To mcdLayerTileLayerid_s.Length - 1
                    If mcdLayerTileLayerids(j) = mcdLayerTileLayerid_s(k) Then
                        Return True
                    End If
                    Dim objs As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid, mcdLayerTileLayerid_s(k))
                    If IsIntersection(objb, objs) Then
                        Return True
                    End If
                Next
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Each window is the box grown by 20 units per side, so an XMin of 100 searches from 80.
    ''' Returns True on the first layer where one object appears in both windows, or an object from
    ''' the first window intersects one from the second. Returns False when mcdFnos is empty or no
    ''' layer yields such a pair.
    ''' </summary>
    Private Function isComWallByDoor(ByVal mbr As MBRVar, ByVal tempmbr As MBRVar) As Boolean
        For j2 As Integer = 1 To mcdFnos.Count
            Dim mcdLayerTileLayerid As Integer = mcdFnos(j2)
            Dim mcdLayerTileLayerids() As Integer = Nothing
            Dim mcdLayerTileLayerid_s() As Integer = Nothing
            CadObj.GetLayerObj(mcdLayerTileLayerid, mbr.XMin - 20, mbr.YMin - 20, mbr.XMax + 20, mbr.YMax + 20, mcdLayerTileLayerids, True)
            CadObj.GetLayerObj(mcdLayerTileLayerid, tempmbr.XMin - 20, tempmbr.YMin - 20, tempmbr.XMax + 20, tempmbr.YMax + 20, mcdLayerTileLayerid_s, True)
            If mcdLayerTileLayerids Is Nothing OrElse mcdLayerTileLayerids.Length = 0 Then
                Continue For
            End If
            If mcdLayerTileLayerid_s Is Nothing OrElse mcdLayerTileLayerid_s.Length = 0 Then
                Continue For
            End If
            For j As Integer = 0 To mcdLayerTileLayerids.Length - 1
                Dim objb As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid, mcdLayerTileLayerids(j))
                For k As Integer = 0 To mcdLayerTileLayerid_s.Length - 1
                    ' An id present in both lists is an object lying in both windows. This check
                    ' comes before the costlier IsIntersection call.
                    If mcdLayerTileLayerids(j) = mcdLayerTileLayerid_s(k) Then
                        Return True
                    End If
                    Dim objs As GraphicsBlock = CadObj.GetObjValue(mcdLayerTileLayerid, mcdLayerTileLayerid_s(k))
                    If IsIntersection(objb, objs) Then
                        Return True
                    End If
                Next
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' 从线中获取墙
    ''' </summary>
    ''' <param name="walllinecol"></param>
    ''' <remarks></remarks>
    Private Sub GetLinesWall1(ByRef walllinecol As Collection)
        ' Splits lines into groups. Each group starts from the current first line and collects
        ' every remaining line that overlaps it in parallel projection, widening the seed as it
        ' goes so membership is transitive. Only groups of two or more lines go to GetLinesWall,
        ' which appends the resulting walls to walllinecol.
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim le0, le1 As LineShape
        Dim walllinecols As New Collection
        Dim walllinecolls As New Collection
        ' i is never advanced, so lines(1) is always the seed. The loop runs while at least two
        ' lines remain; a final single line stays in lines, where GetOtherLine can still merge it.
        While (lines IsNot Nothing AndAlso i <= lines.Count - 1)
            le0 = lines(i)
            walllinecolls = New Collection
            walllinecolls.Add(le0)
            walllinecols.Add(walllinecolls)
            ' The seed is removed before scanning so it is never compared with itself.
            lines.Remove(i)
            j = i
            While (j <= lines.Count)
                le1 = lines(j)
                If (LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2)) Then
                    ' le0 is widened to cover le1, so later overlap tests in this group use the
                    ' combined extent.
                    GetMaxLenLine(le0, le1)
                    walllinecolls.Add(le1)
                    lines.Remove(j)
                    ' The scan restarts at the first line after each absorption, because the
                    ' widened seed may now overlap lines already passed over.
                    j = 1
                Else
                    j += 1
                End If

            End While
        End While
        Dim wallcols As Collection
        For i = 1 To walllinecols.Count
            wallcols = walllinecols.Item(i)
            ' A group of one line cannot form a wall and is dropped here.
            If wallcols.Count > 1 Then
                GetLinesWall(walllinecol, wallcols)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pairs the lines of one group into wallLine records in docol, then turns each pair into a
    ''' Wall. The first pass finds, for each line, its best partner among later lines (Old) and the
    ''' best line in an existing pair it could take over (New). A smaller length difference is
    ''' better, and differences within 5 prefer the thicker width. A second pass pairs leftovers
    ''' with looser tests.
    ''' </summary>
    Private Sub GetLinesWall(ByRef walllinecol As Collection, ByVal lecol As Collection)
        Dim wl As wallLine
        Dim le0 As LineShape
        Dim i, j, m, n As Integer
        i = 1
        j = 1
        Dim bOldZu As Boolean = False
        Dim bNewZu As Boolean = False
        Dim dOldLen, dOldLen0 As Double '记录双线的长度
        Dim iOldWidth As Integer '记录墙厚
        Dim iOldJ As Integer '记录双线中的其中一个，以便于另一个做比较
        Dim dNewLen, dNewLen0 As Double
        Dim iNewWidth As Integer
        Dim iNewJ As Integer
        ' iNewWall is the position in docol of the pair that could be broken, and iNewJ is the
        ' position of the taken line inside that pair.
        Dim iNewWall As Integer
        Dim docol As New Collection
        ' i advances only when le0 stays unpaired. When pairing removes le0, the next line slides
        ' into position i and is tried next.
        While (i <= lecol.Count - 1)
            le0 = lecol.Item(i)
            bOldZu = False
            bNewZu = False
            j = i + 1
            While (j <= lecol.Count)
                Dim le1 As LineShape = lecol.Item(j)

                '投影在线里
                If (LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2)) And CalcTwoLine(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2) Then
                    Dim width As Integer
                    Dim len As Double
                    width = GetPtToLine(le0.Pt1, le0.pt2, le1.Pt1)
                    ' width is the distance from le1's first point to le0's line, and len is the
                    ' difference of the two lengths. Lines of 3000 and 2800 give len 200.
                    len = Math.Abs(CalcDistance(le0.Pt1, le0.pt2) - CalcDistance(le1.Pt1, le1.pt2))
                    '得出墙厚后，对比长度
                    For m = 1 To widthcol.Count()
                        ' Snapping example: a gap of 238 with widths 120 and 240 fails against 120
                        ' (difference 118) and matches 240 (difference 2).
                        Dim w1 As Integer = width - CInt(widthcol.Item(m))
                        If (Math.Abs(w1) <= 5) Then
                            ' The first match is just stored. Later matches replace it when their
                            ' len is within 5 and their width is not smaller, or when their len is
                            ' smaller than the stored one.
                            If bOldZu = False Then   '如果还没有做比较，就把数据存入OLD
                                bOldZu = True
                                iOldWidth = widthcol.Item(m)
                                iOldJ = j
                                dOldLen = len
                                Exit For
                            Else
                                If Math.Abs(dOldLen - len) <= 5 Then '长度差都一样,取墙厚大的
                                    If (iOldWidth > CInt(widthcol.Item(m))) Then
                                        Exit For
                                    Else
                                        iOldWidth = widthcol.Item(m)
                                        iOldJ = j
                                        dOldLen = len
                                    End If
                                Else
                                    If len >= dOldLen Then
                                        Exit For
                                    Else
                                        iOldWidth = widthcol.Item(m)
                                        iOldJ = j
                                        dOldLen = len
                                    End If
                                End If
                            End If

                        End If

                    Next
                End If
                j += 1
            End While
            '第二套比较
            For m = 1 To docol.Count
                Dim wls As wallLine = docol.Item(m)
                For n = 1 To wls.linecol.Count
                    Dim le1 As LineShape = wls.linecol.Item(n)
                    ' Existing pairs are compared with the same overlap and 40 percent tests used
                    ' for unpaired lines.
                    If (LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2)) And CalcTwoLine(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2) Then
                        Dim width As Integer
                        Dim len As Double
                        width = GetPtToLine(le0.Pt1, le0.pt2, le1.Pt1)
                        len = Math.Abs(CalcDistance(le0.Pt1, le0.pt2) - CalcDistance(le1.Pt1, le1.pt2))
                        ' Only a pair whose own length difference exceeds le0's by more than 5 is
                        ' a candidate. A pair with len 400 against le0's 150 qualifies, since 250
                        ' exceeds 5.
                        If wls.len - len > 5 Then
                            For iold As Integer = 1 To widthcol.Count()
                                Dim w1 As Integer = width - CInt(widthcol.Item(iold))
                                If (Math.Abs(w1) <= 5) Then
                                    If bNewZu = False Then   '如果还没有版比较，就把数据存入OLD
                                        bNewZu = True
                                        iNewWidth = widthcol.Item(iold)
                                        iNewWall = m
                                        iNewJ = n
                                        dNewLen = len
                                        Exit For
                                    Else
                                        If Math.Abs(dNewLen - len) <= 5 Then '长度差都一样,取墙厚大的
                                            If (iNewWidth > CInt(widthcol.Item(iold))) Then
                                                Exit For
                                            Else
                                                iNewWidth = widthcol.Item(iold)
                                                iNewWall = m
                                                iNewJ = n
                                                dNewLen = len
                                            End If
                                        Else
                                            If len >= dNewLen Then
                                                Exit For
                                            Else
                                                iNewWidth = widthcol.Item(iold)
                                                iNewWall = m
                                                iNewJ = n
                                                dNewLen = len
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If

                Next

            Next
            ' With both candidates and lengths within 5, the Old pairing is kept when its width is
            ' not larger than New, or New is at least the target pair's width; otherwise le0 takes
            ' over. With different lengths, Old is kept when New's length is greater or its width
            ' is at least the pair's width.
            If (bNewZu And bOldZu) Then  '两个都有值找到
                If Math.Abs(dNewLen - dOldLen) <= 5 Then
                    Dim wls As wallLine = docol.Item(iNewWall)
                    If iOldWidth <= iNewWidth Or iNewWidth >= wls.width Then
                        wl = New wallLine
                        wl.linecol = New Collection
                        wl.linecol.Add(le0)
                        wl.linecol.Add(lecol(iOldJ))
                        ' iOldJ is always greater than i, so removing it first leaves index i
                        ' still pointing at le0.
                        lecol.Remove(iOldJ)
                        lecol.Remove(i)
                        wl.width = iOldWidth
                        wl.len = dOldLen
                        docol.Add(wl)
                    Else
                        wl = New wallLine
                        wl.linecol = New Collection
                        wl.width = iNewWidth
                        wl.len = dNewLen
                        wl.linecol.Add(le0)
                        ' Takeover: le0 and the taken line form a new pair. The broken pair's
                        ' other lines return to the end of lecol and are paired again later in
                        ' this loop, and the broken pair leaves docol.
                        lecol.Remove(i)
                        Dim wlNew As wallLine = docol.Item(iNewWall)
                        wl.linecol.Add(wlNew.linecol.Item(iNewJ))
                        For m = 1 To wlNew.linecol.Count
                            If m <> iNewJ Then
                                Dim wlds As wallLine = docol.Item(iNewWall)
                                lecol.Add(wlds.linecol.Item(m))
                            End If
                        Next
                        docol.Remove(iNewWall)
                        docol.Add(wl)
                    End If
                Else
                    Dim wls As wallLine = docol.Item(iNewWall)
                    If dNewLen > dOldLen Or iNewWidth >= wls.width Then
                        wl = New wallLine
                        wl.linecol = New Collection
                        wl.linecol.Add(le0)
                        wl.linecol.Add(lecol(iOldJ))
                        lecol.Remove(iOldJ)
                        lecol.Remove(i)
                        wl.width = iOldWidth
                        wl.len = dOldLen
                        docol.Add(wl)
                    Else
                        wl = New wallLine
                        wl.linecol = New Collection
                        wl.width = iNewWidth
                        wl.len = dNewLen
                        wl.linecol.Add(le0)
                        lecol.Remove(i)
                        Dim wlNew As wallLine = docol.Item(iNewWall)
                        wl.linecol.Add(wlNew.linecol.Item(iNewJ))
                        For m = 1 To wlNew.linecol.Count
                            If m <> iNewJ Then
                                Dim wlds As wallLine = docol.Item(iNewWall)
                                lecol.Add(wlds.linecol.Item(m))
                            End If
                        Next
                        docol.Remove(iNewWall)
                        docol.Add(wl)
                    End If

                End If

            ElseIf (bNewZu And Not bOldZu) Then
                ' With only a New candidate, le0 takes over only when its snapped width is smaller
                ' than that pair's width. Otherwise le0 is skipped.
                If (iNewWidth < CType(docol.Item(iNewWall), wallLine).width) Then
                    wl = New wallLine
                    wl.linecol = New Collection
                    wl.width = iNewWidth
                    wl.len = dNewLen
                    wl.linecol.Add(le0)
                    lecol.Remove(i)
                    Dim wlNew As wallLine = docol.Item(iNewWall)
                    wl.linecol.Add(wlNew.linecol.Item(iNewJ))
                    For m = 1 To wlNew.linecol.Count
                        If m <> iNewJ Then
                            Dim wlds As wallLine = docol.Item(iNewWall)
                            lecol.Add(wlds.linecol.Item(m))
                        End If
                    Next
                    docol.Remove(iNewWall)
                    docol.Add(wl)
                Else
                    i += 1
                End If
            ElseIf (Not bNewZu And bOldZu) Then
                ' With only an Old candidate, le0 and that line become a pair directly.
                wl = New wallLine
                wl.len = dOldLen
                wl.linecol = New Collection
                wl.linecol.Add(le0)
                wl.linecol.Add(lecol(iOldJ))
                lecol.Remove(iOldJ)
                lecol.Remove(i)
                wl.width = iOldWidth
                docol.Add(wl)
            Else
                i += 1
            End If
        End While
        ' Second pass over leftovers: any two lines overlapping in projection, without the 40
        ' percent test or any length comparison, whose gap is within 5 of a catalog width become a
        ' pair using the first such width.
        i = 1
        While (i <= lecol.Count - 1)
            le0 = lecol.Item(i)
            bOldZu = False
            bNewZu = False
            j = i + 1
            While (j <= lecol.Count)
                Dim le1 As LineShape = lecol.Item(j)

                '投影在线里
                If (LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2)) Then
                    Dim width As Integer
                    Dim len As Double
                    width = GetPtToLine(le0.Pt1, le0.pt2, le1.Pt1)
                    len = Math.Abs(CalcDistance(le0.Pt1, le0.pt2) - CalcDistance(le1.Pt1, le1.pt2))
                    '得出墙厚后，对比长度
                    For m = 1 To widthcol.Count()
                        ' Matching uses the same 5-unit tolerance as the first pass, but the first
                        ' width that fits wins immediately.
                        Dim w1 As Integer = width - CInt(widthcol.Item(m))
                        If (Math.Abs(w1) <= 5) Then
                            bOldZu = True
                            wl = New wallLine
                            wl.len = dOldLen
                            wl.linecol = New Collection
                            wl.linecol.Add(le0)
                            wl.linecol.Add(lecol(j))
                            ' j is greater than i, so j is removed first to keep index i valid.
                            lecol.Remove(j)
                            lecol.Remove(i)
                            wl.width = widthcol.Item(m)
                            docol.Add(wl)
                            ' Exit While leaves the innermost While, the j loop, skipping j += 1.
                            ' Because le0 was paired, i stays put.
                            Exit While

                        End If

                    Next
                End If
                j += 1
            End While
            If Not bOldZu Then
                i += 1
            End If
        End While
        ' Each pair becomes a Wall. GetOtherLine first lengthens both lines with collinear
        ' leftovers from lines. Both lines are then offset by half their measured gap, each with a
        ' point of the other as MoveByCross reference, and the four points are sorted along the
        ' wall.
        Dim getotherlinecount As Integer
        For getotherlinecount = 1 To docol.Count
            Dim wln As wallLine = docol.Item(getotherlinecount)
            GetOtherLine(wln)
            Dim pt0 As LineShape = wln.linecol.Item(1)
            Dim pt1 As LineShape = wln.linecol.Item(2)
            Dim wid As New Wall
            Dim pts(3) As PointDouble
            pts(0) = pt0.Pt1
            pts(1) = pt0.pt2
            pts(2) = pt1.Pt1
            pts(3) = pt1.pt2
            Dim wd As Integer = GetPtToLine(pt0.Pt1, pt0.pt2, pt1.Pt1)
            MoveByCross(pts(0), pts(1), wd / 2, pts(2))
            MoveByCross(pts(2), pts(3), wd / 2, pts(0))
            ' The outermost sorted points become the centreline ends. Horizontal lines spanning x
            ' 0 to 3000 and x 200 to 3200 sort to 0, 200, 3000, 3200, giving a wall from 0 to
            ' 3200.
            PtOrder(pts)
            wid.pt0 = pts(0)
            wid.pt1 = pts(3)
            ' The wall takes the snapped catalog width, not the measured gap.
            wid.width = wln.width

            walllinecol.Add(wid)
        Next

        docol = Nothing
    End Sub

    ''' <summary>
    ''' Shifts le1 by its distance from le0's line, with pts(0) as reference, then sorts all four
    ''' points along the line's axis. le0 becomes the span from first to last. Example: le0 from x 0
    ''' to 1000 and le1 from x 600 to 1800 yields le0 from 0 to 1800.
    ''' </summary>
    Private Sub GetMaxLenLine(ByRef le0 As LineShape, ByVal le1 As LineShape)
        Dim pts(3) As PointDouble
        pts(0) = le0.Pt1
        pts(1) = le0.pt2
        pts(2) = le1.Pt1
        pts(3) = le1.pt2
        Dim d As Double = GetPtToLine(pts(0), pts(1), pts(2))
        MoveByCross(pts(2), pts(3), d, pts(0))
        PtOrder(pts)
        Dim le As New LineShape
        le0.Pt1 = pts(0)
        le0.pt2 = pts(3)
    End Sub

    ''' <summary>
    ''' Repeatedly searches lines for a segment that overlaps le0 in projection and lies on le1's
    ''' line within 3 units, or the reverse. A match is merged into that side by keeping the
    ''' outermost of the four points, removed from lines, and the scan restarts because the extended
    ''' line may now reach others.
    ''' </summary>
    Private Sub GetOtherLine(ByRef wl As wallLine)
        Dim le0, le1 As LineShape
        Dim i As Integer
        ' When lines is Nothing or empty the pair is left as it is.
        If lines IsNot Nothing Then
            If lines.Count = 0 Then
                Exit Sub
            End If
            le0 = wl.linecol.Item(1)
            le1 = wl.linecol.Item(2)
            i = 1
            Dim bFind As Boolean = False
            Dim pts(3) As PointDouble
            ' While (1) converts 1 to True. The loop ends only through the Exit While after a scan
            ' without a match; each match removes one line, so it terminates.
            While (1)
                bFind = False
                i = 1
                While (i <= lines.Count)
                    Dim le As LineShape = lines.Item(i)
                    ' Because IsOnTheSameLine allows 3 units, a segment slightly off le1's line
                    ' still counts as part of it.
                    If LineProjectionline(le0.Pt1, le0.pt2, le.Pt1, le.pt2) And IsOnTheSameLine(le1.Pt1, le1.pt2, le.Pt1, le.pt2) Then
                        pts(0) = le1.Pt1
                        pts(1) = le1.pt2
                        pts(2) = le.Pt1
                        pts(3) = le.pt2
                        PtOrder(pts)
                        le1.Pt1 = pts(0)
                        le1.pt2 = pts(3)
                        lines.Remove(i)
                        bFind = True
                        Exit While
                    ElseIf LineProjectionline(le1.Pt1, le1.pt2, le.Pt1, le.pt2) And IsOnTheSameLine(le0.Pt1, le0.pt2, le.Pt1, le.pt2) Then
                        pts(0) = le0.Pt1
                        pts(1) = le0.pt2
                        pts(2) = le.Pt1
                        pts(3) = le.pt2
                        PtOrder(pts)
                        le0.Pt1 = pts(0)
                        le0.pt2 = pts(3)
                        lines.Remove(i)
                        bFind = True
                        Exit While
                    Else
                        i = i + 1
                    End If
                End While
                If bFind = False Then
                    ' linecol is rebuilt from le0 and le1, so positions 1 and 2, read right after
                    ' this call, hold the extended lines.
                    wl.linecol.Clear()
                    wl.linecol.Add(le0)
                    wl.linecol.Add(le1)
                    Exit While
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' 从弧中获取墙
    ''' </summary>
    ''' <param name="wallArccol"></param>
    ''' <remarks></remarks>
    Private Sub GetArcsWall(ByRef wallArccol As Collection)
        ' Pairs arcs that share a centre and overlap in angle. The radius difference is snapped to
        ' a catalog width within 5 units, giving a WallArc on the mean radius covering the
        ' combined angles. Radii 1000 and 1238 give 238, snapped to 240, on radius 1119.
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim arc0, arc1, arc2 As ArcShape
        Dim bret As Boolean = False
        Dim width As Integer
        ' i advances only when arc0 found no partner. Pairs are removed, so the next arc slides
        ' into position i.
        While (arcs IsNot Nothing AndAlso i <= arcs.Count - 1)
            arc0 = arcs.Item(i)
            bret = False
            j = i + 1
            While (j <= arcs.Count)
                arc1 = arcs.Item(j)
                ' arc2 is only assigned when the function returns True, so it is read only inside
                ' this branch.
                If (ArcProjectionArc(arc0, arc1, arc2)) Then
                    width = Math.Abs(arc0.Radius - arc1.Radius)
                    Dim m As Integer
                    For m = 1 To widthcol.Count()
                        Dim w As Integer = width - CInt(widthcol.Item(m))
                        If Math.Abs(w) <= 5 Then
                            Dim wlarc As New WallArc
                            ' The stored width is the catalog value, not the measured radius
                            ' difference.
                            width = widthcol.Item(m)
                            wlarc.width = width
                            wlarc.originpt = arc2.OriginPt
                            wlarc.radius = arc2.Radius
                            wlarc.startAng = arc2.StartAngle
                            wlarc.EndAng = arc2.EndAngle
                            wallArccol.Add(wlarc)
                            ' j is greater than i, so removing j first leaves index i valid.
                            arcs.Remove(j)
                            arcs.Remove(i)
                            bret = True
                            Exit While
                        End If

                    Next
                End If
                If bret Then
                    Exit While
                End If
                j = j + 1
            End While
            ' When a pair was made, i stays, so the arc now at position i is tried next.
            If bret Then
            Else
                i = i + 1
            End If
        End While

    End Sub
    ''' <summary>
    ''' 获取墙的层号图形参数集合
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCpt_id() As Boolean
        ' The type is bound to the query's placeholder. The first matching row gives cpt_id,
        ' prename and graphyType, the last taken from the graphy table's id. Returns False when
        ' the query fails or returns no rows.
        Dim selStr As String = "select a.id,a.prename,b.id from pub_cpt_class a, pub_cpt_graphy b where b.pid=a.id and a.typename=? "
        Dim da As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        If g_db.QueryInterfacePara(selStr, da, "查询公共图形参数表不成功！") = False Then
            Return False
        End If
        ' Only the first row is used. Any further classes with the same type name are ignored.
        If da Is Nothing OrElse da.Tables(0).Rows.Count = 0 Then Return False
        cpt_id = da.Tables(0).Rows(0).Item(0)
        prename = da.Tables(0).Rows(0).Item(1)
        graphyType = da.Tables(0).Rows(0).Item(2)
        da.Dispose()
        da = Nothing
        Return True
    End Function
    ''' <summary>
    ''' 获取所有的公共参数集合
    ''' </summary>
    ''' <param name="idcol"></param>
    ''' <remarks></remarks>
    Private Sub Getpubvalues(ByRef idcol As Collection)
        ' Builds idcol, mapping each parameter value (the key) to its item id for items under
        ' cpt_id with the current graphy type. If the query fails or returns nothing, idcol stays
        ' empty and Getins_id creates a new item for every thickness.
        Dim selStr As String = "select a.id ,b.value from pub_cpt_item a,pub_cpt_item_param b where b.pid=a.id and a.pid=?  and a.graphytype=?"
        Dim da As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphyType)
        If g_db.QueryInterfacePara(selStr, da, "查询公共图形参数表不成功！") = False Then
            Exit Sub
        End If
        If da IsNot Nothing Then
            If da.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim i As Integer
            For i = 0 To da.Tables(0).Rows.Count - 1
                ' Collection.Add raises an error on a duplicate key, so this check keeps only the
                ' first row for each value.
                If idcol.Contains(da.Tables(0).Rows(i).Item(1)) = False Then
                    idcol.Add(da.Tables(0).Rows(i).Item(0), da.Tables(0).Rows(i).Item(1))
                End If
            Next
            da.Dispose()
            da = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Finds an instance id for a thickness in three steps: the run cache, then a catalog item
    ''' keyed by that size with an instance found or added on paperid, and otherwise a newly created
    ''' catalog item. Collection.Item with an Integer is positional, so CStr(size) forces a key
    ''' lookup; Contains and Add convert size to a string key, so 240 becomes "240".
    ''' </summary>
    Private Sub Getins_id(ByRef ins_id As Integer, ByRef size As Integer, ByVal idcol As Collection)
        If ins_idcol.Contains(size) Then
            ins_id = ins_idcol.Item(CStr(size))
            Exit Sub
        End If
        Dim id As Integer
        If idcol.Contains(size) Then
            id = idcol.Item(CStr(size))
            ' The ins_id left by IsInIns_cpt, or by AddInsCpt when no instance was found, is what
            ' gets cached below.
            If IsInIns_cpt(id, paperid, ins_id) = False Then
                AddInsCpt(ins_id, paperid, id)
            End If
            ins_idcol.Add(ins_id, size)
            Exit Sub
        End If
        Dim name As String
        ' A new item's name is a fixed prefix followed by the size. Its code comes from
        ' GetCopyName with the class id and prefix, and Kindxs carries the size as its only
        ' parameter.
        name = "墙厚" & size
        Dim code As String
        Dim Kindxs(0) As Integer
        Kindxs(0) = size
        code = GetCopyName(cpt_id, prename)
        AddPubCpt(cpt_id, id, code, name, graphyType, Kindxs)
        ' Only for these two type names is the item's thickness property also written with the
        ' size.
        If type = "砌体内墙" OrElse type = "砌体外墙" Then
            update_pub_cpt_item_property_wall(id, "砖厚", size)
        End If
        ' Registering the new id in idcol lets later walls of the same size in this run resolve it
        ' as an existing item.
        idcol.Add(id, size)
        AddInsCpt(ins_id, paperid, id)
        ins_idcol.Add(ins_id, size)
    End Sub
    ''' <summary>
    ''' 线与线投影
    ''' </summary>
    ''' <param name="pt0">第一个点的坐标</param>
    ''' <param name="pt1">第二个点的坐标</param>
    ''' <param name="linept0">线的点的坐标</param>
    ''' <param name="linept1">线的点的坐标</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LineProjectionline(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        ' True when two parallel segments overlap along their direction. The first segment's ends
        ' are projected onto the second line, and the cases are: first inside second, second
        ' inside first, or one foot strictly inside the second segment.
        If Func.ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim ptt0 As PointDouble = NormalLineInterSect(pt0, linept0, linept1)
            Dim ptt1 As PointDouble = NormalLineInterSect(pt1, linept0, linept1)
            If (IsOnSect(ptt0, linept0, linept1)) And (IsOnSect(ptt1, linept0, linept1)) Then
                Return True
            ElseIf (IsOnSect(linept0, ptt0, ptt1)) And (IsOnSect(linept1, ptt1, ptt0)) Then
                Return True
            ElseIf IsOnSect(ptt0, linept0, linept1) AndAlso (Not IsSamePoint(ptt0, linept0)) And (Not IsSamePoint(ptt0, linept1)) Then
                Return True
            ElseIf IsOnSect(ptt1, linept0, linept1) AndAlso (Not IsSamePoint(ptt1, linept0)) And (Not IsSamePoint(ptt1, linept1)) Then
                Return True
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' 计算两条线的半截长度是否满足墙厚要求
    ''' </summary>
    ''' <param name="pt0">定墙所画线的左起始点或终点</param>
    ''' <param name="pt1">定墙所画线的右起始点或终点</param>
    ''' <param name="linept0"></param>
    ''' <param name="linept1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcTwoLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        ' Uses the same projection cases as LineProjectionline, but requires the overlap to exceed
        ' 40 percent of the relevant lengths. Parallel segments failing every case return False.
        Dim ll1 As Double = CalcDistance(pt0, pt1)
        Dim ll2 As Double = CalcDistance(linept0, linept1)
        If Func.ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim dis As Double
            Dim ptt0 As PointDouble = NormalLineInterSect(pt0, linept0, linept1)
            Dim ptt1 As PointDouble = NormalLineInterSect(pt1, linept0, linept1)
            If (IsOnSect(ptt0, linept0, linept1)) And (IsOnSect(ptt1, linept0, linept1)) Then
                dis = CalcDistance(ptt0, ptt1)
                ' First inside second: the projected length must exceed 0.4 of the second segment,
                ' so 500 over 1000 passes.
                If dis / ll2 > 0.4 Then
                    Return True
                End If
            ElseIf (IsOnSect(linept0, ptt0, ptt1)) And (IsOnSect(linept1, ptt1, ptt0)) Then
                dis = ll2
                If dis / ll1 > 0.4 Then
                    Return True
                End If
            ElseIf IsOnSect(ptt0, linept0, linept1) AndAlso (Not IsSamePoint(ptt0, linept0)) And (Not IsSamePoint(ptt0, linept1)) Then
                ' Partial overlap runs from the inner foot to whichever end of the second segment
                ' lies between the feet.
                If IsOnSect(linept0, ptt0, ptt1) Then
                    dis = CalcDistance(ptt0, linept0)
                Else
                    dis = CalcDistance(ptt0, linept1)
                End If

                ' Both ratios must pass. Two 1000-long segments shifted by 700 overlap 300, a
                ' ratio of 0.3, and fail; shifted by 500 they overlap 500 and pass.
                If dis / ll2 > 0.4 And dis / ll1 > 0.4 Then
                    Return True
                End If
            ElseIf IsOnSect(ptt1, linept0, linept1) AndAlso (Not IsSamePoint(ptt1, linept0)) And (Not IsSamePoint(ptt1, linept1)) Then
                If IsOnSect(linept0, ptt0, ptt1) Then
                    dis = CalcDistance(ptt1, linept0)
                Else
                    dis = CalcDistance(ptt1, linept1)
                End If
                If dis / ll2 > 0.4 And dis / ll1 > 0.4 Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' 圆弧与圆弧投影
    ''' </summary>
    ''' <param name="arc0">圆弧0</param>
    ''' <param name="arc1">圆弧1</param>
    ''' <param name="arc2">输出圆弧1</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ArcProjectionArc(ByVal arc0 As ArcShape, ByVal arc1 As ArcShape, ByRef arc2 As ArcShape) As Boolean
        ' Arcs must share a centre and overlap in angle. arc2 is then built on the mean radius,
        ' the wall's centreline, with the merged angle range.
        If (IsSamePoint(arc0.OriginPt, arc1.OriginPt)) = False Then '圆心不同
            Return False
        End If
        ' arc0's centre and radius are passed for both arcs, so only the angular ranges are
        ' compared on one circle.
        If Not IsArcAtArc(arc0.OriginPt, arc0.Radius, arc0.StartAngle, arc0.EndAngle, arc0.OriginPt, arc0.Radius, arc1.StartAngle, arc1.EndAngle) Then
            Return False
        End If
        arc2 = New ArcShape
        arc2.OriginPt = arc0.OriginPt
        arc2.Radius = (arc0.Radius + arc1.Radius) / 2
        GetMaxARC(arc0.StartAngle, arc0.EndAngle, arc1.StartAngle, arc1.EndAngle, arc2.StartAngle, arc2.EndAngle)
        Return True

    End Function
    '获取近似值
    Private Sub GetMaxARC(ByVal startAng0 As Double, ByVal endAng0 As Double, ByVal startAng1 As Double, ByVal endAng1 As Double, _
                          ByRef MaxStart As Double, ByRef MaxEnd As Double)
        ' VB Mod on Doubles keeps the sign of the dividend, so negative results are lifted by 360
        ' below. Trace with arc0 from 0 to 90 and arc1 from 60 to 150: ang0 90 and ang1 30 keep
        ' start 0; then 90 against 150 picks end 150, giving 0 to 150.
        Dim ang0 As Double = endAng0 - startAng0
        Dim ang1 As Double = endAng0 - startAng1
        ang0 = ang0 Mod 360
        ang1 = ang1 Mod 360
        If ang0 < 0 Then
            ang0 += 360
        End If
        If ang1 < 0 Then
            ang1 += 360
        End If

        ' The larger sweep from a candidate start to arc0's end decides which start is kept.
        If ang0 < ang1 Then
            MaxStart = startAng1
        Else
            MaxStart = startAng0
        End If
        ' With the start fixed, the end farther from it in sweep order is chosen.
        ang0 = endAng0 - MaxStart
        ang1 = endAng1 - MaxStart
        ang0 = ang0 Mod 360
        ang1 = ang1 Mod 360
        If ang0 < 0 Then
            ang0 += 360
        End If
        If ang1 < 0 Then
            ang1 += 360
        End If

        If ang0 < ang1 Then
            MaxEnd = endAng1
        Else
            MaxEnd = endAng0
        End If
        ' Keeps the end above the start: a range from 300 to 30 becomes 300 to 390.
        If MaxEnd < MaxStart Then
            MaxEnd = MaxEnd + 360
        End If
    End Sub
    '点排序
    Private Sub PtOrder(ByRef pt() As PointDouble)
        ' Sorts in place along one axis by exchange sort. Y is used when the direction from pt(0)
        ' to pt(1) is within 5 degrees of 90 or 270, and X otherwise. For horizontal points with x
        ' 1000, 0, 1200, 200, the order becomes 0, 200, 1000, 1200.
        If pt Is Nothing Then Exit Sub
        Dim ptt As PointDouble
        Dim k As Double
        Dim i As Integer
        Dim j As Integer
        k = GetLineAngle(pt(0), pt(1))
        If Math.Abs(k - 90) < 5 OrElse Math.Abs(k - 270) < 5 Then
            For i = 0 To pt.Length - 2
                For j = i + 1 To pt.Length - 1
                    If pt(i).Y > pt(j).Y Then
                        ptt = pt(i)
                        pt(i) = pt(j)
                        pt(j) = ptt
                    End If
                Next
            Next
        Else
            For i = 0 To pt.Length - 2
                For j = i + 1 To pt.Length - 1
                    If pt(i).X > pt(j).X Then
                        ptt = pt(i)
                        pt(i) = pt(j)
                        pt(j) = ptt
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 两线是否在相同直线上（两条线是否重合）
    ''' </summary>
    ''' <param name="pt0">线的坐标点</param>
    ''' <param name="pt1">线的坐标点</param>
    ''' <param name="linept0">线的坐标点</param>
    ''' <param name="linept1">线的坐标点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsOnTheSameLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        ' True when the lines are parallel and linept0 lies within 3 units of the first line.
        ' Otherwise execution falls through to the Boolean default, False.
        If IsParallel(pt0, pt1, linept0, linept1) Then
            Dim dis As Double = GetPtToLine(pt0, pt1, linept0)
            If dis <= 3 Then
                Return True
            End If
        End If

    End Function
    ''' <summary>
    '''判断两线是否平行
    ''' </summary>
    ''' <param name="line1pt1"></param>
    ''' <param name="line1pt2"></param>
    ''' <param name="line2pt1"></param>
    ''' <param name="line2pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsParallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        ' Uses this class's own IsParallel rather than Func.ComponentMath.IsParallel. The
        ' tolerance is half a degree either way, including opposite directions.
        Dim angle1 As Double = GetLineAngle(line1pt1, line1pt2)
        Dim angle2 As Double = GetLineAngle(line2pt1, line2pt2)
        ' Examples: 10 and 190.3 differ by 180.3, within 0.5 of 180, so True. 0.2 and 359.9 differ
        ' by 359.7, above 359.5, so True.
        If (Math.Abs(angle1 - angle2) < 0.5 Or Math.Abs(angle1 - angle2) > 359.5 Or Math.Abs(Math.Abs(angle1 - angle2) - 180) < 0.5 Or Math.Abs(Math.Abs(angle1 - angle2) - 180) > 359.5) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
