' Finds where CAD shapes (polylines, arcs, ellipses, and unions of line and arc pieces) overlap,
' and pulls out the shared regions. The boolean checks first test whole containment. Otherwise
' they build a GDI+ GraphicsPath for the source shape, take bounding rectangles from
' GetMbrByAreaObj and let GetOverLineArc collect line and arc pieces against that path; any piece
' found counts as overlap. GetOverGraphy runs that collection in both directions and draws the
' pieces on a freshly cleared layer. CloseClass then traces closed loops from them, and each loop
' is returned as a UnionBlock before the layer is deleted again. Each path is created and disposed
' within the call that needs it.
Imports System.Math
Imports CadLib.CadCore
Imports CadLib.clipper
Imports CadLib
Partial Public Class OverlayClass
    Public Shared MbrCol1 As Collection
    Public Shared MbrCol2 As Collection
    Public Shared Mbr1 As MBRDoubleVar
    Public Shared Mbr2 As MBRDoubleVar
    ''' <summary>
    ''' Returns True when either shape wholly contains the other, or when GetOverLineArc fills at
    ''' least one output array. It is given destObj first, srcObj's path and both bounding
    ''' rectangles. A source that yields no path counts as no overlap. VB's Or evaluates both
    ''' IsFullContain calls even when the first is already True.
    ''' </summary>
    Public Shared Function IsOverGraphy(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If srcObj Is Nothing Or destObj Is Nothing Then Return False
        If LayerObjectClass.IsFullContain(srcObj, destObj) Or LayerObjectClass.IsFullContain(destObj, srcObj) Then Return True
        Dim path As Drawing2D.GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(srcObj, path)
        If path Is Nothing Then Return False
        Dim Line12() As PolyLineBlock = Nothing
        Dim Arc12() As ArcBlock = Nothing
        Dim srcMbr As MBRDoubleVar, destMbr As MBRDoubleVar
        Dim srcCol As Collection, destCol As Collection
        srcCol = Nothing
        ' GetMbrByAreaObj returns the bounding rectangle and fills the ByRef collection; each
        ' rectangle is passed to GetOverLineArc together with its own collection, so the pairs
        ' must not be mixed.
        srcMbr = GetMbrByAreaObj(srcObj, srcCol)
        destCol = Nothing
        destMbr = GetMbrByAreaObj(destObj, destCol)
        GetOverLineArc(destObj, destMbr, destCol, srcObj, srcMbr, srcCol, path, Line12, Arc12, True)
        ' The path is used only by GetOverLineArc, so it is released right away; the result
        ' depends only on whether either output array was filled.
        path.Dispose()
        path = Nothing
        ' Both arrays start as Nothing, so the shapes are reported as not overlapping only when
        ' GetOverLineArc filled neither.
        If Line12 Is Nothing And Arc12 Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Checks by shape type whether a shape touches the rectangle. A polyline is tested segment by
    ''' segment and stops at the first hit, and an arc uses IsArcOverMbr. An ellipse only compares
    ''' its own bounding rectangle. Other types, and a polyline with fewer than two points, give
    ''' False.
    ''' </summary>
    Public Shared Function IsGraphyOverMbr(ByVal Obj As GraphicsBlock, ByVal mbr As MBRDoubleVar) As Boolean
        Dim i, j As Integer
        Dim obj1 As GraphicsBlock
        If TypeOf Obj Is PolyLineBlock Then
            For i = 0 To CType(Obj, PolyLineBlock).ps.Length - 2
                If IsLineOverMbr(CType(Obj, PolyLineBlock).ps(i), CType(Obj, PolyLineBlock).ps(i + 1), mbr) Then
                    Return True
                End If
            Next
            Return False
        ElseIf TypeOf Obj Is ArcBlock Then
            Return IsArcOverMbr(CType(Obj, ArcBlock), mbr)
        ElseIf TypeOf Obj Is EllipseBlock Then
            Return IsMbrOver(Obj.DblMbr, mbr)
        ElseIf TypeOf Obj Is UnionBlock Then
            ' UnionBlock.data is a 1-based Collection, hence the loop from 1 to Count. Any member
            ' that is not a PolyLineBlock is cast to ArcBlock, so a union must hold only lines and
            ' arcs or the cast throws.
            For j = 1 To CType(Obj, UnionBlock).data.Count
                obj1 = CType(CType(Obj, UnionBlock).data(j), GraphicsBlock)
                If TypeOf obj1 Is PolyLineBlock Then
                    If IsLineOverMbr(CType(obj1, GraphicsBlock), mbr) Then
                        Return True
                    End If

                Else
                    If IsArcOverMbr(CType(obj1, ArcBlock), mbr) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same steps as IsOverGraphy, except that GetOverLineArc receives False as its last argument
    ''' instead of True; the two results can differ only through what that flag changes inside
    ''' GetOverLineArc.
    ''' </summary>
    Public Shared Function IsOverGraphy1(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        If srcObj Is Nothing Or destObj Is Nothing Then Return False

        If LayerObjectClass.IsFullContain(srcObj, destObj) Or LayerObjectClass.IsFullContain(destObj, srcObj) Then Return True

        Dim path As Drawing2D.GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(srcObj, path)
        If path Is Nothing Then Return False

        Dim Line12() As PolyLineBlock = Nothing
        Dim Arc12() As ArcBlock = Nothing
        Dim srcMbr As MBRDoubleVar, destMbr As MBRDoubleVar
        Dim srcCol As Collection, destCol As Collection
        srcCol = Nothing
        srcMbr = GetMbrByAreaObj(srcObj, srcCol)
        destCol = Nothing
        destMbr = GetMbrByAreaObj(destObj, destCol)
        GetOverLineArc(destObj, destMbr, destCol, srcObj, srcMbr, srcCol, path, Line12, Arc12, False)

        path.Dispose()
        path = Nothing

        If Line12 Is Nothing And Arc12 Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Swaps the arguments so the area shape supplies the path and the bounding rectangle paired
    ''' with it, while the line shape is the one passed first to GetOverLineArc.
    ''' </summary>
    Public Shared Function IsLineOverAreaGraphy(ByVal lineObj As GraphicsBlock, ByVal AreaObj As GraphicsBlock) As Boolean
        Return IsOverGraphy(AreaObj, lineObj)
    End Function
    ''' <summary>
    ''' Compares two shapes of the same kind through ComponentMath; a polyline paired with an arc,
    ''' or any other type, returns False.
    ''' </summary>
    Public Shared Function IsOverLineGraphy(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        If obj1 Is Nothing Or obj2 Is Nothing Then Return False
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim pt1 As New PointDouble, pt2 As New PointDouble, pt1_1 As New PointDouble, pt2_1 As New PointDouble
                obj1.GetBegEndPoint(pt1, pt2)
                ' Only begin and end points are used, so a multi-vertex polyline is compared as
                ' the straight segment between its ends; a zero-length segment on either side
                ' returns False before the test.
                If ComponentMath.IsSamePoint(pt1, pt2) Then Return False
                obj2.GetBegEndPoint(pt1_1, pt2_1)
                If ComponentMath.IsSamePoint(pt1_1, pt2_1) Then Return False
                If ComponentMath.IsLineCantionLine(pt1, pt2, pt1_1, pt2_1, False) Then
                    Return True
                End If
                Return False
            End If
            Return False
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is ArcBlock Then
                Dim cPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                ' Arc angles are mirrored before the test: start and end swap and each becomes 360
                ' minus itself, so an arc from 30 to 90 becomes 270 to 330. Centre and radius come
                ' from the bounding rectangle.
                Dim BegAng As Double = 360 - CType(obj1, ArcBlock).EndAng
                Dim EndAng As Double = 360 - CType(obj1, ArcBlock).StartAng
                Dim cPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim r1 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Dim BegAng1 As Double = 360 - CType(obj2, ArcBlock).EndAng
                Dim EndAng1 As Double = 360 - CType(obj2, ArcBlock).StartAng

                If ComponentMath.IsArcContainArc(cPt, r, BegAng, EndAng, cPt1, r1, BegAng1, EndAng1) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns 1 when a probe point near the shape's first corner lies inside path, else 0; types
    ''' other than polyline and union always return 1.
    ''' </summary>
    Public Shared Function GetObjSN(ByVal Obj As GraphicsBlock, ByVal path As Drawing2D.GraphicsPath) As Integer
        If TypeOf Obj Is PolyLineBlock Then
            ' Reads the first three vertices, so the polyline needs at least three points. The
            ' probe lies 10 units from the middle vertex in direction ang/2 + ang1, with ang from
            ' GetTowLinesAngle(pt, pt2, pt1) and ang1 the direction of the first segment.
            ' IsVisible takes Single coordinates, hence CSng.
            Dim pt As PointDouble = CType(Obj, PolyLineBlock).ps(0), pt1 As PointDouble = CType(Obj, PolyLineBlock).ps(1), pt2 As PointDouble = CType(Obj, PolyLineBlock).ps(2)
            Dim ang As Double = ComponentMath.GetTowLinesAngle(pt, pt2, pt1), ang1 As Double = ComponentMath.GetLineAngle(pt, pt1)
            Dim pt3 As PointDouble = ComponentMath.GetExtendPt(pt1, ang / 2 + ang1, 10)
            If path.IsVisible(CSng(pt3.X), CSng(pt3.Y)) = True Then Return 1
            Return 0
        ElseIf TypeOf Obj Is UnionBlock Then
            ' Only the first two members are used (data is 1-based). Their shared endpoint becomes
            ' ptMid and their other ends become ptleft and ptRight before the same probe test as
            ' for a polyline.
            Dim obj1 As GraphicsBlock = CType(CType(Obj, UnionBlock).data(1), GraphicsBlock)
            Dim obj2 As GraphicsBlock = CType(CType(Obj, UnionBlock).data(2), GraphicsBlock)
            Dim pt As New PointDouble, pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble
            obj1.GetBegEndPoint(pt, pt1)
            obj2.GetBegEndPoint(pt2, pt3)
            Dim ptleft As PointDouble, ptMid As PointDouble, ptRight As PointDouble
            ' The three tests match a shared endpoint explicitly; the Else branch assumes the
            ' first member's end meets the second's end, and a pair with no common point also
            ' lands there.
            If ComponentMath.IsSamePoint(pt, pt2) Then
                ptleft = pt1
                ptMid = pt
                ptRight = pt3
            ElseIf ComponentMath.IsSamePoint(pt, pt3) Then
                ptleft = pt1
                ptMid = pt
                ptRight = pt2
            ElseIf ComponentMath.IsSamePoint(pt1, pt2) Then
                ptleft = pt
                ptMid = pt1
                ptRight = pt3
            Else
                ptleft = pt
                ptMid = pt1
                ptRight = pt2
            End If
            Dim ang As Double = ComponentMath.GetTowLinesAngle(ptleft, ptRight, ptMid), ang1 As Double = ComponentMath.GetLineAngle(ptleft, ptMid)
            Dim pt4 As PointDouble = ComponentMath.GetExtendPt(ptMid, ang / 2 + ang1, 10)
            If path.IsVisible(CSng(pt4.X), CSng(pt4.Y)) = True Then Return 1
            Return 0
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Computes the regions two closed shapes share and returns each one as a UnionBlock in
    ''' UnionObjs. UnionObjs stays Nothing when there is no overlap or a path cannot be built.
    ''' CadObj supplies the scratch layer the pieces are drawn on.
    ''' </summary>
    Public Shared Sub GetOverGraphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
        UnionObjs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        ' An ellipse is rebuilt as a union of two half arcs, 0 to 180 and 180 to 360, with centre
        ' and radius from its bounding rectangle, so later steps only see lines, arcs and unions.
        If TypeOf Obj1 Is EllipseBlock Then
            Dim newPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr), newr As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            Dim tmpArc(1) As ArcBlock
            tmpArc(0) = CType(LayerObjectClass.ConstructGraphy(newPt, newr, 0, 180), ArcBlock)
            tmpArc(1) = CType(LayerObjectClass.ConstructGraphy(newPt, newr, 180, 360), ArcBlock)
            Obj1 = CType(LayerObjectClass.ConstructGraphy(CType(Nothing, PolyLineBlock()), tmpArc), UnionBlock)
        End If
        If TypeOf Obj2 Is EllipseBlock Then
            Dim newPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr), newr As Double = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
            Dim tmpArc(1) As ArcBlock
            tmpArc(0) = CType(LayerObjectClass.ConstructGraphy(newPt, newr, 0, 180), ArcBlock)
            tmpArc(1) = CType(LayerObjectClass.ConstructGraphy(newPt, newr, 180, 360), ArcBlock)
            Obj2 = CType(LayerObjectClass.ConstructGraphy(CType(Nothing, PolyLineBlock()), tmpArc), UnionBlock)
        End If
        Dim path As Drawing2D.GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj1, path)
        ' If either path cannot be built, the sub leaves with UnionObjs still Nothing.
        If path Is Nothing Then Exit Sub
        Dim path1 As Drawing2D.GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, path1)
        If path1 Is Nothing Then Exit Sub
        Dim Line12() As PolyLineBlock = Nothing
        Dim Line21() As PolyLineBlock = Nothing
        Dim Arc12() As ArcBlock = Nothing
        Dim Arc21() As ArcBlock = Nothing
        Dim col As Collection = Nothing
        Dim mbr1 As MBRDoubleVar = GetMbrByAreaObj(Obj1, col)
        Dim col1 As Collection = Nothing
        Dim mbr2 As MBRDoubleVar = GetMbrByAreaObj(Obj2, col1)
        ' Both directions are collected: Line12/Arc12 from the call with Obj1 first and Obj2's
        ' path, and Line21/Arc21 from the call with Obj2 first and Obj1's path.
        GetOverLineArc(Obj1, mbr1, col, Obj2, mbr2, col1, path1, Line12, Arc12, True)
        GetOverLineArc(Obj2, mbr2, col1, Obj1, mbr1, col, path, Line21, Arc21, True)
        path.Dispose()
        path = Nothing
        path1.Dispose()
        path1 = Nothing
        ' With no pieces from either call, the only overlap left is full containment. The
        ' bounding-rectangle test filters cheaply before IsFullContain, and the contained shape is
        ' returned whole. If neither shape contains the other, the result stays Nothing.
        If Line12 Is Nothing And Line21 Is Nothing And Arc12 Is Nothing And Arc21 Is Nothing Then
            If mbr2.FullContain(mbr1) Then
                If LayerObjectClass.IsFullContain(Obj2, Obj1) Then
                    If TypeOf Obj1 Is UnionBlock Then
                        ReDim UnionObjs(0)
                        UnionObjs(0) = CType(Obj1, UnionBlock)
                        Exit Sub
                    ElseIf TypeOf Obj1 Is EllipseBlock Then
                        Dim o As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim arc1 As ArcBlock = CType(LayerObjectClass.ConstructGraphy(o, r, 0, 180), ArcBlock)
                        Dim arc2 As ArcBlock = CType(LayerObjectClass.ConstructGraphy(o, r, 180, 360), ArcBlock)
                        Dim tmp(1) As ArcBlock
                        tmp(0) = arc1
                        tmp(1) = arc2
                        Dim tmp1 As UnionBlock = CType(LayerObjectClass.ConstructGraphy(CType(Nothing, PolyLineBlock()), tmp), UnionBlock)
                        ReDim UnionObjs(0)
                        UnionObjs(0) = tmp1
                        Exit Sub
                    Else
                        ' A contained polyline is split into one PolyLineBlock per segment (5
                        ' vertices give 4 segments) and wrapped in a union, so callers receive a
                        ' UnionBlock in every case.
                        Dim tmp(CType(Obj1, PolyLineBlock).ps.Length - 2) As PolyLineBlock
                        For i As Integer = 0 To CType(Obj1, PolyLineBlock).ps.Length - 2
                            tmp(i) = CType(LayerObjectClass.ConstructGraphy(CType(Obj1, PolyLineBlock).ps(i), CType(Obj1, PolyLineBlock).ps(i + 1)), PolyLineBlock)
                        Next
                        Dim tmp1 As UnionBlock = CType(LayerObjectClass.ConstructGraphy(tmp, CType(Nothing, ArcBlock())), UnionBlock)
                        If tmp1 Is Nothing Then Exit Sub
                        ReDim UnionObjs(0)
                        UnionObjs(0) = tmp1
                        Exit Sub
                    End If
                End If
            ElseIf mbr1.FullContain(mbr2) Then
                If LayerObjectClass.IsFullContain(Obj1, Obj2) Then
                    If TypeOf Obj2 Is UnionBlock Then
                        ReDim UnionObjs(0)
                        UnionObjs(0) = CType(Obj2, UnionBlock)
                        Exit Sub
                    ElseIf TypeOf Obj2 Is EllipseBlock Then
                        Dim o As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim arc1 As ArcBlock = CType(LayerObjectClass.ConstructGraphy(o, r, 0, 180), ArcBlock)
                        Dim arc2 As ArcBlock = CType(LayerObjectClass.ConstructGraphy(o, r, 180, 360), ArcBlock)
                        Dim tmp(1) As ArcBlock
                        tmp(0) = arc1
                        tmp(1) = arc2
                        Dim tmp1 As UnionBlock = CType(LayerObjectClass.ConstructGraphy(CType(Nothing, PolyLineBlock()), tmp), UnionBlock)
                        ReDim UnionObjs(0)
                        UnionObjs(0) = tmp1
                    Else
                        Dim tmp(CType(Obj2, PolyLineBlock).ps.Length - 1) As PolyLineBlock
                        For i As Integer = 0 To CType(Obj2, PolyLineBlock).ps.Length - 2
                            tmp(i) = CType(LayerObjectClass.ConstructGraphy(CType(Obj2, PolyLineBlock).ps(i), CType(Obj2, PolyLineBlock).ps(i + 1)), PolyLineBlock)
                        Next
                        Dim tmp1 As UnionBlock = CType(LayerObjectClass.ConstructGraphy(tmp, CType(Nothing, ArcBlock())), UnionBlock)
                        If tmp1 Is Nothing Then Exit Sub
                        ReDim UnionObjs(0)
                        UnionObjs(0) = CType(LayerObjectClass.ConstructGraphy(tmp, CType(Nothing, ArcBlock())), UnionBlock)
                        Exit Sub
                    End If
                End If
            End If
            Exit Sub
        End If
        ' The pieces are drawn on the layer number returned by GetRealFno(1, 99). DelLayer clears
        ' it first, so leftovers from an earlier run cannot join the traced loops.
        Dim fno As Integer = CadObj.GetRealFno(1, 99)
        CadObj.DelLayer(fno, True)
        Dim girderLayer As New GirderBreakClass
        girderLayer.fno = fno
        girderLayer.UpdataPrj_Layer_set()
        Dim IOpath As String = PubModule.g_db.m_cn.ConnectionString
        ' Takes the text between the last "=" (the data source comes last, after the password that
        ' SqlDB.DbClass puts first) and the last "\" of the connection string and appends "\". For
        ' example, "password=;Data Source=C:\proj\db.sdf" gives "C:\proj\". The string must
        ' contain "=" before a "\", or Substring throws.
        IOpath = IOpath.Substring(IOpath.LastIndexOf("="c) + 1, IOpath.LastIndexOf("\"c) - IOpath.LastIndexOf("="c) - 1) & "\"
        ' InitLayer receives the folder taken from the connection string; DrawObj then puts all
        ' four piece sets on the layer for CloseClass to trace.
        girderLayer.InitLayer(CadObj, "临时图层", IOpath)
        girderLayer.DrawObj(CadObj, fno, Line12, Arc12, Line21, Arc21)
        Dim CloseObj As New CloseClass
        Dim psNoArr() As Collection = Nothing
        ' CalParamNotCheck runs on the layer before GetAllClose reads it. GetAllClose returns one
        ' collection per closed loop, and each loop is turned into a UnionBlock and appended,
        ' growing UnionObjs by one element per loop.
        CloseObj.CalParamNotCheck(CadObj, fno)
        CloseObj.GetAllClose(CadObj, fno, psNoArr)
        If Not psNoArr Is Nothing Then
            For i As Integer = 0 To psNoArr.Length - 1
                Dim unionObj As UnionBlock = Nothing
                CloseObj.UnionPsToUnion(CadObj, psNoArr(i), unionObj)
                If UnionObjs Is Nothing Then
                    ReDim UnionObjs(0)
                Else
                    ReDim Preserve UnionObjs(UnionObjs.Length)
                End If
                UnionObjs(UnionObjs.Length - 1) = unionObj
            Next
        End If
        CloseObj = Nothing
        Dim Line12_1() As PolyLineBlock = Nothing
        If Not Line12 Is Nothing Then
            For i As Integer = 0 To Line12.Length - 1
                If Line12_1 Is Nothing Then
                    ReDim Line12_1(0)
                Else
                    ReDim Preserve Line12_1(Line12_1.Length)
                End If
                Line12_1(Line12_1.Length - 1) = Line12(i)
            Next
        End If
        If Not Line21 Is Nothing Then
            For i As Integer = 0 To Line21.Length - 1
                If Line12_1 Is Nothing Then
                    ReDim Line12_1(0)
                Else
                    ReDim Preserve Line12_1(Line12_1.Length)
                End If
                Line12_1(Line12_1.Length - 1) = Line21(i)
            Next
        End If
        Dim Arc12_1() As ArcBlock = Nothing
        If Not Arc12 Is Nothing Then
            For i As Integer = 0 To Arc12.Length - 1
                If Arc12_1 Is Nothing Then
                    ReDim Arc12_1(0)
                Else
                    ReDim Preserve Arc12_1(Arc12_1.Length)
                End If
                Arc12_1(Arc12_1.Length - 1) = Arc12(i)
            Next
        End If
        If Not Arc21 Is Nothing Then
            For i As Integer = 0 To Arc21.Length - 1
                If Arc12_1 Is Nothing Then
                    ReDim Arc12_1(0)
                Else
                    ReDim Preserve Arc12_1(Arc12_1.Length)
                End If
                Arc12_1(Arc12_1.Length - 1) = Arc21(i)
            Next
        End If
        ' The scratch layer is deleted and the layer settings refreshed while holding
        ' CadObj.threadLock, excluding other code that locks the same object. An error is shown in
        ' a message box rather than rethrown, and the lock is released in Finally.
        Try
            Threading.Monitor.Enter(CadObj.threadLock)
            CadObj.DelLayer(fno, True)
            girderLayer.UpdataPrj_Layer_set()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            girderLayer = Nothing
            Threading.Monitor.Exit(CadObj.threadLock)
        End Try
    End Sub

End Class
