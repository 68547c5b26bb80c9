' Finds the closed region around a picked point, checks new graphics against existing ones on the
' decoration layers, and adds floor and ceiling area objects with their labels. GetMidDeco
' searches left, then right, then above, then below the point. For each direction it narrows a
' thin strip of layer objects to the nearest line or arc with GetOrderLine, then asks a CloseClass
' to trace the area from that entity. The coincidence checks query graphics inside a bounding
' rectangle on RealZSCNO and keep those whose pen code is a given code or that code plus one.
' IsIntRoom tests a traced outline against the wall layers next to WallClass.QCNO. All of these
' methods work on the shared CadObj drawing and the Real* layer numbers of the class.
Imports System.IO
Imports System.Math
Imports System.Collections.ObjectModel
Imports CADImport.ImportDxf
Imports CADImport.ImportDwg
Imports CADImport.ImportCommon
Imports CADImport
Imports CADImport.CadImportMng
Imports CADImport.ImportCommon.LayTextStyleClass
Imports CADImport.DxfCode
Imports CADImport.DxfExport
Imports CADImport.ImportDwg.ImportDwgMng

Imports Func
Imports Func.CBoundary
Imports Func.DBOperationClass
Imports Func.LayerObjectClass
Imports Func.LayerTextClass
Imports Func.LineDivideClass
Imports Func.LineMeasureClass
Imports Func.TextOperationClass
Imports Func.ComponentMath
Imports Func.PrjOperationClass
Imports Func.PrjOperationClass.ProjRec
Imports Func.LayParamClass
Imports Func.LayerNameClass
Imports Func.TextCodeInfoClass
Imports Func.LayerVisibleClass
Imports Func.LayerBlockClass
Imports Func.BlockOperation
Imports Func.OverlayClass

Imports CADLib.CAD2DConst
Imports CADLib.CADConst
Imports CADLib.CADProject
Imports CADLib.GraphyCAD
Imports CADLib.CADInfo

Imports Cad3DLib

Imports CADLib.CADGraphicMath
Imports CADLib.CADDrawEnv
Imports CADLib
Partial Public Class DecorateClass
    Inherits BaseComponet

    ''' <summary>
    ''' Finds the entity in fids, line or arc, that a horizontal or vertical line through pt meets
    ''' nearest on one side. Ordertype 1 looks left, 2 right, 3 above and 4 below; any other value
    ''' does nothing. The winning fid is written to refid, and refid is left as the caller set it
    ''' when nothing qualifies, so callers pre-set it to 0 and test for that.
    ''' </summary>
    Sub GetOrderLine(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByVal Ordertype As Integer, ByRef refid As Integer)
        Dim val As Double = 0
        If Ordertype = 1 Then '用自左向右连接求点到直线的外垂线
            Dim Obj As GraphicsBlock = Nothing
            Dim fid As Integer = 0
            Dim relpt As PointDouble
            Dim PPt1 As PointDouble = pt, ppt2 As PointDouble = pt, RefPt As PointDouble
            ' The second point only sets the direction of the line through pt that is intersected
            ' with each entity; here it is horizontal.
            ppt2.X = ppt2.X - 5000
            Dim NewValue, oldvalue As Double
            ' Starts the best distance at the maximum so the first valid hit always wins. Later
            ' hits must be strictly closer, so when two hits tie, the one earlier in fids is kept.
            oldvalue = Double.MaxValue
            For i As Integer = 0 To fids.Length - 1
                fid = fids(i)
                ' Ids that no longer resolve to an object are skipped.
                Obj = CadObj.GetObjValue(fno, fid)
                If Obj Is Nothing Then Continue For
                RefPt = Nothing
                If TypeOf Obj Is PolyLineBlock Then
                    ' Only the first two vertices of a polyline are tested, so a polyline counts
                    ' as the single segment ps(0)-ps(1).
                    RefPt = ComponentMath.GetTowLineIntersecPt(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), PPt1, ppt2)
                    If IsBreakLine(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), RefPt) Then
                        ' Keeps hits at or left of pt, including one exactly on pt. Example: with
                        ' pt.X = 100, lines crossing at X = 40 and X = 70 give 60 and 30, so the X
                        ' = 70 line wins; one at X = 130 gives -30 and is rejected.
                        If pt.X - RefPt.X >= val Then
                            If pt.X - RefPt.X < oldvalue Then
                                oldvalue = pt.X - RefPt.X
                                refid = fid
                            End If
                        End If
                    End If
                ElseIf TypeOf Obj Is ArcBlock Then
                    Dim Ps() As PointDouble = Nothing, OriPt As PointDouble, radius, tempendang, tempInang As Double
                    ' The arc's centre and radius are taken from its bounding rectangle DblMbr,
                    ' not from stored arc fields.
                    OriPt = GetOriginPtByMbr(Obj.DblMbr)
                    radius = GetRadiusByMbr(Obj.DblMbr)
                    ' The stored angles are mirrored as 360 minus the angle, and end and start
                    ' swap roles. The same converted pair is passed to both the intersection and
                    ' the on-arc test.
                    tempendang = 360 - CType(Obj, ArcBlock).EndAng
                    tempInang = 360 - CType(Obj, ArcBlock).StartAng
                    GetArcLineIntersectPt(PPt1, ppt2, OriPt, radius, tempendang, tempInang, Ps)
                    ' An arc the line misses gives no points and is skipped.
                    If Ps Is Nothing Then Continue For
                    For j As Integer = 0 To Ps.Length - 1
                        If IsBreakArc(OriPt, radius, tempendang, tempInang, Ps(j)) Then
                            RefPt = Ps(j)
                            ' Each intersection is scored on its own, so an arc crossed twice
                            ' competes with whichever crossing is nearer.
                            If pt.X - RefPt.X >= val Then
                                If pt.X - RefPt.X < oldvalue Then
                                    oldvalue = pt.X - RefPt.X
                                    refid = fid
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        ElseIf Ordertype = 2 Then '用自右向左连接求点到直线的外垂线
            Dim Obj As GraphicsBlock = Nothing
            Dim fid As Integer = 0
            Dim relpt As PointDouble
            Dim PPt1 As PointDouble = pt, ppt2 As PointDouble = pt, RefPt As PointDouble
            ' Mirror of the left search: hits are measured as RefPt.X - pt.X and must be zero or
            ' more, so only entities at or right of pt are kept.
            ppt2.X = ppt2.X + 5000
            Dim NewValue, oldvalue As Double
            oldvalue = Double.MaxValue

            For i As Integer = 0 To fids.Length - 1
                fid = fids(i)
                Obj = CadObj.GetObjValue(fno, fid)
                If Obj Is Nothing Then Continue For
                RefPt = Nothing
                If TypeOf Obj Is PolyLineBlock Then
                    RefPt = ComponentMath.GetTowLineIntersecPt(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), PPt1, ppt2)
                    If IsBreakLine(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), RefPt) Then

                        ' Example: pt.X = 100 with crossings at 130 and 180 gives 30 and 80, so
                        ' the X = 130 entity wins.
                        If -(pt.X - RefPt.X) >= val Then
                            If -(pt.X - RefPt.X) < oldvalue Then
                                oldvalue = -(pt.X - RefPt.X)
                                refid = fid
                            End If
                        End If
                    End If
                ElseIf TypeOf Obj Is ArcBlock Then
                    Dim Ps() As PointDouble = Nothing, OriPt As PointDouble, radius, tempendang, tempInang As Double
                    OriPt = GetOriginPtByMbr(Obj.DblMbr)
                    radius = GetRadiusByMbr(Obj.DblMbr)
                    tempendang = 360 - CType(Obj, ArcBlock).EndAng
                    tempInang = 360 - CType(Obj, ArcBlock).StartAng
                    GetArcLineIntersectPt(PPt1, ppt2, OriPt, radius, tempendang, tempInang, Ps)
                    If Ps Is Nothing Then Continue For
                    For j As Integer = 0 To Ps.Length - 1
                        ' Recomputes the same centre, radius and mirrored angles as the locals
                        ' above, so the test matches the one used in the first branch.
                        If IsBreakArc(GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), 360 - CType(Obj, ArcBlock).EndAng, 360 - CType(Obj, ArcBlock).StartAng, Ps(j)) Then

                            RefPt = Ps(j)
                            If -(pt.X - RefPt.X) >= val Then
                                If -(pt.X - RefPt.X) < oldvalue Then
                                    oldvalue = -(pt.X - RefPt.X)
                                    refid = fid
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        ElseIf Ordertype = 3 Then '用自下向上连接求点到直线的外垂线
            Dim Obj As GraphicsBlock = Nothing
            Dim fid As Integer = 0
            Dim relpt As PointDouble
            Dim PPt1 As PointDouble = pt, ppt2 As PointDouble = pt, RefPt As PointDouble
            ' The distance below is RefPt.Y - pt.Y, so only hits at or above pt are accepted;
            ' GetMidDeco pairs this type with a strip above the point.
            ppt2.Y = ppt2.Y - 5000
            Dim NewValue, oldvalue As Double
            oldvalue = Double.MaxValue
            For i As Integer = 0 To fids.Length - 1
                fid = fids(i)
                Obj = CadObj.GetObjValue(fno, fid)
                If Obj Is Nothing Then Continue For
                RefPt = Nothing
                If TypeOf Obj Is PolyLineBlock Then
                    RefPt = ComponentMath.GetTowLineIntersecPt(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), PPt1, ppt2)
                    If IsBreakLine(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), RefPt) Then
                        ' Example: pt.Y = 0 with crossings at Y = 20 and Y = 50 gives 20 and 50;
                        ' the Y = 20 entity wins and one at Y = -10 is rejected.
                        If -(pt.Y - RefPt.Y) >= val Then
                            If -(pt.Y - RefPt.Y) < oldvalue Then
                                oldvalue = -(pt.Y - RefPt.Y)
                                refid = fid
                            End If
                        End If
                    End If
                ElseIf TypeOf Obj Is ArcBlock Then
                    Dim Ps() As PointDouble = Nothing, OriPt As PointDouble, radius, tempendang, tempInang As Double
                    OriPt = GetOriginPtByMbr(Obj.DblMbr)
                    radius = GetRadiusByMbr(Obj.DblMbr)
                    tempendang = 360 - CType(Obj, ArcBlock).EndAng
                    tempInang = 360 - CType(Obj, ArcBlock).StartAng
                    GetArcLineIntersectPt(PPt1, ppt2, OriPt, radius, tempendang, tempInang, Ps)
                    If Ps Is Nothing Then Continue For
                    For j As Integer = 0 To Ps.Length - 1
                        If IsBreakArc(GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), 360 - CType(Obj, ArcBlock).EndAng, 360 - CType(Obj, ArcBlock).StartAng, Ps(j)) Then
                            RefPt = Ps(j)
                            If -(pt.Y - RefPt.Y) >= val Then
                                If -(pt.Y - RefPt.Y) < oldvalue Then
                                    oldvalue = -(pt.Y - RefPt.Y)
                                    refid = fid
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        ElseIf Ordertype = 4 Then '用自下向上连接求点到直线的外垂线
            Dim Obj As GraphicsBlock = Nothing
            Dim fid As Integer = 0
            Dim relpt As PointDouble
            Dim PPt1 As PointDouble = pt, ppt2 As PointDouble = pt, RefPt As PointDouble
            ' Uses pt.Y - RefPt.Y, so only hits at or below pt are accepted; GetMidDeco pairs this
            ' type with a strip below the point.
            ppt2.Y = ppt2.Y + 5000
            Dim NewValue, oldvalue As Double
            oldvalue = Double.MaxValue
            For i As Integer = 0 To fids.Length - 1
                fid = fids(i)
                Obj = CadObj.GetObjValue(fno, fid)
                If Obj Is Nothing Then Continue For
                RefPt = Nothing
                If TypeOf Obj Is PolyLineBlock Then
                    RefPt = ComponentMath.GetTowLineIntersecPt(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), PPt1, ppt2)
                    If IsBreakLine(CType(Obj, PolyLineBlock).ps(0), CType(Obj, PolyLineBlock).ps(1), RefPt) Then
                        ' Example: pt.Y = 0 with crossings at Y = -15 and Y = -40 gives 15 and 40,
                        ' so the Y = -15 entity wins.
                        If pt.Y - RefPt.Y >= val Then
                            If pt.Y - RefPt.Y < oldvalue Then
                                oldvalue = pt.Y - RefPt.Y
                                refid = fid
                            End If
                        End If
                    End If
                ElseIf TypeOf Obj Is ArcBlock Then
                    Dim Ps() As PointDouble = Nothing, OriPt As PointDouble, radius, tempendang, tempInang As Double
                    OriPt = GetOriginPtByMbr(Obj.DblMbr)
                    radius = GetRadiusByMbr(Obj.DblMbr)
                    tempendang = 360 - CType(Obj, ArcBlock).EndAng
                    tempInang = 360 - CType(Obj, ArcBlock).StartAng
                    GetArcLineIntersectPt(PPt1, ppt2, OriPt, radius, tempendang, tempInang, Ps)
                    If Ps Is Nothing Then Continue For
                    For j As Integer = 0 To Ps.Length - 1
                        If IsBreakArc(GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), 360 - CType(Obj, ArcBlock).EndAng, 360 - CType(Obj, ArcBlock).StartAng, Ps(j)) Then

                            RefPt = Ps(j)
                            If pt.Y - RefPt.Y >= val Then
                                If pt.Y - RefPt.Y < oldvalue Then
                                    oldvalue = pt.Y - RefPt.Y
                                    refid = fid
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns False for records with type 0 or -1, or whose type maps to the class name "栏杆", and
    ''' True for any other type.
    ''' </summary>
    Private Function IsNeedDecoWall(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ' These two type values are rejected before GetClassName is consulted.
        If rec.type = 0 Then Return False
        If rec.type = -1 Then Return False
        Dim classname As String
        classname = GetClassName(rec.type)
        If classname = "栏杆" Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Thin instance wrapper over the shared LayerObjectClass comparison.
    ''' </summary>
    Public Function IsSameGraphy(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        Return LayerObjectClass.IsSameGraphy(obj1, obj2)
    End Function
    ''' <summary>
    ''' Builds a graphic from the point collection, then reports whether an identical graphic
    ''' already exists on RealZSCNO with pen code penColor or penColor + 1. Returns False when no
    ''' graphic can be built from Ps.
    ''' </summary>
    Public Function IsAreaCoincide(ByVal Ps As Collection, ByVal penColor As Integer) As Boolean

        Dim Graphytemp2 As GraphicsBlock = GetGraphyByPs(Ps, CadObj)
        If Graphytemp2 Is Nothing Then Return False
        Dim mbr As New MBRVar
        ' The search area is the bounding rectangle of the points, so only graphics that the layer
        ' query returns for that rectangle are compared.
        GetPsMbr(Ps, mbr)
        Dim temp As GraphicsBlock()
        temp = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZSCNO, temp)
        If Not temp Is Nothing Then

            For Each aGraphy As GraphicsBlock In temp
                ' Both penColor and penColor + 1 count as a match, so callers pass the lower of
                ' the two codes.
                If (aGraphy.PenCode = penColor) Or (aGraphy.PenCode = penColor + 1) Then
                    If LayerObjectClass.IsSameGraphy(aGraphy, Graphytemp2) Then Return True
                End If
            Next
        Else : Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same check as the point-collection overload, but takes an existing graphic and uses its own
    ''' bounding rectangle for the search.
    ''' </summary>
    Public Function IsAreaCoincide(ByVal graphy As GraphicsBlock, ByVal penColor As Integer) As Boolean

        If graphy Is Nothing Then Return False
        Dim mbr As New MBRVar
        GetMbrValue(graphy, mbr)
        Dim temp As GraphicsBlock()
        temp = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZSCNO, temp)
        If Not temp Is Nothing Then
            For Each aGraphy As GraphicsBlock In temp
                If (aGraphy.PenCode = penColor) Or (aGraphy.PenCode = penColor + 1) Then
                    If LayerObjectClass.IsSameGraphy(aGraphy, graphy) Then Return True
                End If
            Next
        Else : Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True when any graphic on RealZSCNO inside Graphy's bounding rectangle carries the
    ''' pen code of layer "内墙面" or "外墙面" (or either code plus one) and overlaps Graphy as a line, as
    ''' judged by IsOverLineGraphy.
    ''' </summary>
    Public Function IsLineCoincide(ByVal Graphy As GraphicsBlock) As Boolean
        If Graphy Is Nothing Then Return False
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim temp() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZSCNO, temp)
        ' The pen codes are looked up by layer name on every call rather than cached.
        Dim NBMxPenCode As Integer = DBOperationClass.GetLayPenCode("内墙面")
        Dim WBMxPenCode As Integer = DBOperationClass.GetLayPenCode("外墙面")
        If Not temp Is Nothing Then
            ' The loop variable is named CadObj and shadows the class member, so inside this loop
            ' CadObj is the candidate graphic, not the drawing.
            For Each CadObj As GraphicsBlock In temp
                If CadObj.PenCode = NBMxPenCode Or CadObj.PenCode = NBMxPenCode + 1 Or CadObj.PenCode = WBMxPenCode Or CadObj.PenCode = WBMxPenCode + 1 Then
                    If IsOverLineGraphy(CadObj, Graphy) Then
                        Return True
                    End If
                End If
            Next
        Else : Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same overlap test as IsLineCoincide, but matches only graphics whose pen code is exactly 21
    ''' or 22.
    ''' </summary>
    Public Function IsBWCLineCoincide(ByVal Graphy As GraphicsBlock) As Boolean
        If Graphy Is Nothing Then Return False
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim temp() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZSCNO, temp)
        If Not temp Is Nothing Then
            For Each CadObj As GraphicsBlock In temp
                ' These two codes are fixed here instead of being looked up by layer name.
                If CadObj.PenCode = 21 Or CadObj.PenCode = 22 Then
                    If IsOverLineGraphy(CadObj, Graphy) Then
                        Return True
                    End If
                End If
            Next
        Else : Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same overlap test as IsLineCoincide, restricted to the pen code of layer "踢脚线" and that code
    ''' plus one.
    ''' </summary>
    Public Function IsLineCoincideTJX(ByVal Graphy As GraphicsBlock) As Boolean
        If Graphy Is Nothing Then Return False
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(Graphy, mbr)
        Dim temp() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealZSCNO, temp)
        Dim TJXPenCode As Integer = DBOperationClass.GetLayPenCode("踢脚线")
        If Not temp Is Nothing Then
            For Each CadObj As GraphicsBlock In temp
                If CadObj.PenCode = TJXPenCode Or CadObj.PenCode = TJXPenCode + 1 Then
                    If IsOverLineGraphy(CadObj, Graphy) Then
                        Return True
                    End If
                End If
            Next
        Else : Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Removes repeated points in place and keeps the first occurrence of each, in the original
    ''' order. Example: [A, B, A, C] becomes [A, B, C].
    ''' </summary>
    Public Sub DeleteSame(ByRef ps() As PointDouble)
        Dim ResultPs(0) As PointDouble
        ' ps must hold at least one point; an empty array fails on this index.
        ResultPs(0) = ps(0)
        Dim temp As Boolean
        For i As Integer = 1 To ps.Length - 1
            temp = True
            For j As Integer = 0 To i - 1
                ' Each point is compared with every earlier input point, including ones already
                ' dropped, which gives the same result as comparing with the kept ones. The cost
                ' grows with the square of the count.
                If IsSamePoint(ps(i), ps(j)) Then
                    temp = False
                    Exit For
                End If
            Next
            If temp Then
                ' The result grows by one slot per kept point, and the caller's array is replaced
                ' only at the end.
                ReDim Preserve ResultPs(ResultPs.Length)
                ResultPs(ResultPs.Length - 1) = ps(i)
            End If
        Next
        ps = ResultPs
    End Sub
    ''' <summary>
    ''' Returns True when both arrays have the same length and every point of ps1 matches some point
    ''' of ps2 under IsSamePoint. Matches are not one-to-one, so [A, A, B] and [A, B, B] compare
    ''' equal. Two empty arrays also compare equal.
    ''' </summary>
    Public Function IsSamePoints(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble) As Boolean
        If ps1.Length <> ps2.Length Then Return False
        Dim i, j As Integer
        i = 0
        j = 0
        For i = 0 To ps1.Length - 1
            For j = 0 To ps2.Length - 1
                If IsSamePoint(ps1(i), ps2(j)) Then Exit For
            Next
            ' After a For loop runs to the end, j equals ps2.Length. Exit For leaves j on the
            ' matching index, so this test means no match was found for ps1(i).
            If j > ps2.Length - 1 Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Lets the CloseClass compute its parameters from this drawing and layer fno; clo is ByRef,
    ''' but only a method is called on it.
    ''' </summary>
    Public Sub GetCloseData(ByRef clo As CloseClass, ByVal fno As Integer)
        clo.CalParam(CadObj, fno)
    End Sub
    ''' <summary>
    ''' Tries to find the closed area containing Pt on layer fno, probing left, right, above and
    ''' below in that order, and stops at the first direction that yields a non-empty area. On
    ''' success cPs gets the area's points and RecPs the matching reference collection, and the
    ''' method returns True. Returns False when every direction fails.
    ''' </summary>
    Public Function GetMidDeco(ByVal clo As CloseClass, ByVal fno As Integer, ByVal Pt As PointDouble, ByRef cPs As Collection, ByRef RecPs As Collection) As Boolean
        Dim refps As Collection = Nothing
        Dim fids() As Integer
        Dim Width As Double
        Dim refmbr As MBRVar
        Dim Refpoint As Double
        Dim reference As Collection = Nothing
        Refpoint = 0
        refmbr = New MBRVar
        ' The search strip reaches 50000 units along the probe direction and 1 unit to each side
        ' across it.
        Width = 50000
        refmbr.XMin = Pt.X - Width
        refmbr.XMax = Pt.X
        refmbr.YMin = Pt.Y - 1
        refmbr.YMax = Pt.Y + 1
        fids = Nothing
        ' Gathers the layer objects in the strip left of Pt. Example: Pt = (1000, 500) gives X
        ' from -49000 to 1000 and Y from 499 to 501.
        CadObj.GetLayerObj(fno, refmbr.XMin, refmbr.YMin, refmbr.XMax, refmbr.YMax, fids, True)
        If Not fids Is Nothing Then
            Dim firPt As Integer = 0
            ' GetOrderLine narrows the strip's objects to the nearest one on the left; a result of
            ' 0 means none qualified.
            GetOrderLine(Pt, fno, fids, 1, firPt) '获取左侧直线
            If Not firPt = 0 Then
                ' The chosen entity and Pt are handed to the CloseClass, which fills refps with
                ' the area's points and reference with the matching records.
                clo.GetCloseAreaByPt(CadObj, fno, firPt, Pt, refps, reference) '获取左侧直线所封闭的多边形
                If Not refps Is Nothing AndAlso refps.Count <> 0 Then
                    ' clo is ByVal, so setting it to Nothing below only drops this method's
                    ' reference; the caller's CloseClass object is unaffected.
                    cPs = refps
                    RecPs = reference
                    '在此只可释放对象，不可释放返回值clo
                    clo = Nothing
                    Return True
                End If
            End If
        End If

        ' Falls back to a strip to the right of Pt when the left search found no entity or no
        ' area.
        refmbr.XMin = Pt.X
        refmbr.XMax = Pt.X + Width
        refmbr.YMin = Pt.Y - 1
        refmbr.YMax = Pt.Y + 1
        fids = Nothing
        CadObj.GetLayerObj(fno, refmbr.XMin, refmbr.YMin, refmbr.XMax, refmbr.YMax, fids, True)
        If Not fids Is Nothing Then
            Dim firPt As Integer = 0
            GetOrderLine(Pt, fno, fids, 2, firPt)
            If Not firPt = 0 Then
                clo.GetCloseAreaByPt(CadObj, fno, firPt, Pt, refps, reference)
                If Not refps Is Nothing AndAlso refps.Count <> 0 Then
                    cPs = refps
                    RecPs = reference
                    '在此只可释放对象，不可释放返回值clo
                    clo = Nothing
                    Return True
                End If
            End If
        End If

        ' Third attempt: a strip above Pt, X within ±1 and Y up to Width higher, scored with
        ' Ordertype 3.
        refmbr.XMin = Pt.X - 1
        refmbr.XMax = Pt.X + 1
        refmbr.YMin = Pt.Y
        refmbr.YMax = Pt.Y + Width
        fids = Nothing
        CadObj.GetLayerObj(fno, refmbr.XMin, refmbr.YMin, refmbr.XMax, refmbr.YMax, fids, True)
        If Not fids Is Nothing Then
            Dim firPt As Integer = 0
            GetOrderLine(Pt, fno, fids, 3, firPt)
            If Not firPt = 0 Then
                clo.GetCloseAreaByPt(CadObj, fno, firPt, Pt, refps, reference)
                If Not refps Is Nothing AndAlso refps.Count <> 0 Then
                    cPs = refps
                    RecPs = reference
                    '在此只可释放对象，不可释放返回值clo
                    clo = Nothing
                    Return True
                End If
            End If
        End If

        ' Last attempt: a strip below Pt, scored with Ordertype 4.
        refmbr.XMin = Pt.X - 1
        refmbr.XMax = Pt.X + 1
        refmbr.YMin = Pt.Y - Width
        refmbr.YMax = Pt.Y
        fids = Nothing
        CadObj.GetLayerObj(fno, refmbr.XMin, refmbr.YMin, refmbr.XMax, refmbr.YMax, fids, True)
        If Not fids Is Nothing Then
            Dim firPt As Integer = 0
            GetOrderLine(Pt, fno, fids, 4, firPt)
            If Not firPt = 0 Then
                clo.GetCloseAreaByPt(CadObj, fno, firPt, Pt, refps, reference)
                If Not refps Is Nothing AndAlso refps.Count <> 0 Then
                    cPs = refps
                    RecPs = reference
                    '在此只可释放对象，不可释放返回值clo
                    clo = Nothing
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Fills mbr with a square of half-side Width centred on pt. Example: pt = (10, 20) with Width
    ''' 5 gives X 5..15 and Y 15..25.
    ''' </summary>
    Public Sub GetMbr(ByVal pt As PointDouble, ByVal Width As Integer, ByRef mbr As MBRVar)
        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width
        mbr.YMin = pt.Y - Width
        mbr.YMax = pt.Y + Width
    End Sub

    ''' <summary>
    ''' Applies the same filter list, with the flag True, to the three decoration layers RealZSCNO,
    ''' RealZSFCNO and RealZSLabCNO.
    ''' </summary>
    Public Sub SetVisible(ByVal filters() As Integer)
        LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.RealZSCNO, filters, True)
        LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.RealZSFCNO, filters, True)
        LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.RealZSLabCNO, filters, True)
    End Sub

    'Parameters:AreaObj(1),面多边形,LabPt(2)房间面编号位置，type（3）类型编号，pencode(4)画笔颜色
    '           roomfid(5):房间面编号，Paperid(6):图纸ID
    Public Sub CreateRoomFloorGroudObj(ByVal AreaObj As GraphicsBlock, ByVal LabPt As PointDouble, _
                                       ByVal type As Integer, ByVal pencode As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' The target layer is resolved from the paper id and ZSCNO, so the same call places the
        ' area on different real layers for different papers.
        Dim Sortcode, realCNO As Integer
        realCNO = GetRealCNO(paperid, DecorateClass.ZSCNO)
        Sortcode = LayParamClass.ApendLayParam

        Dim Rec As New GraphyRec
        Rec.type = type
        ' Each new area takes the next value of the project id sequence.
        Rec.fid = ProjFid.NextVal
        Rec.caption = roomfid
        Rec.status = Sortcode

        AreaObj.PenCode = pencode
        ' The pen code is set on the polygon before it is added, so the stored area carries the
        ' requested colour.
        Me.AddGraphy(AreaObj, realCNO, Rec)

        '添加房间名称标注
        GetFloorGroundLablePs(LabPt)
        ' GetFloorGroundLablePs is called with LabPt just before FloorGroundLablePs is passed to
        ' AddLines. The label is drawn on the layer after the area's, with the same record and pen
        ' code as the area.
        AddLines(realCNO + 1, Rec, Me.CadObj, FloorGroundLablePs, pencode, 0)
    End Sub
    'Parameters:AreaObj(1),面多边形,LabPt(2)房间面编号位置，type（3）类型编号，pencode(4)画笔颜色
    '           roomfid(5):房间面编号，Paperid(6):图纸ID
    Public Sub CreateRoomCeilingObj(ByVal AreaObj As GraphicsBlock, ByVal LabPt As PointDouble, _
                                    ByVal type As Integer, ByVal pencode As Integer, ByVal roomfid As Integer, ByVal paperid As Integer)
        ' Same steps as CreateRoomFloorGroudObj; only the label geometry differs.
        Dim Sortcode, realCNO As Integer
        realCNO = GetRealCNO(paperid, DecorateClass.ZSCNO)
        Sortcode = LayParamClass.ApendLayParam

        Dim Rec As New GraphyRec
        Rec.type = type
        Rec.fid = ProjFid.NextVal
        Rec.caption = roomfid
        Rec.status = Sortcode

        AreaObj.PenCode = pencode
        Me.AddGraphy(AreaObj, realCNO, Rec)

        '添加房间名称标注
        GetCeilingLablePs(LabPt)
        ' The ceiling label goes to realCNO + 1 with the area's record, using CeilingLablePs after
        ' GetCeilingLablePs has been called with LabPt.
        AddLines(realCNO + 1, Rec, Me.CadObj, CeilingLablePs, pencode, 0)
    End Sub
    ''' <summary>
    ''' Walks the entities referenced by the outline points midps and checks the wall lying under
    ''' them. The first such wall with a non-zero thickness decides the result: True when its test
    ''' point lies outside the outline, False otherwise. If no entity gives a decision, the result
    ''' is True.
    ''' </summary>
    Public Function IsIntRoom(ByVal midps As Collection) As Boolean
        Dim un As UnionBlock = Nothing
        ' The outline is held both as a union, used to test whether a point lies on it, and as a
        ' GraphicsPath, used to test whether a point lies inside it.
        LayerObjectClass.PsTransToUnion(CadObj, midps, un)
        Dim QCNO As Integer = CadObj.GetRealFno(WallClass.QCNO)
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        Try

        LayerObjectClass.PsTransPath(CadObj, midps, path)
        Dim retGraphy As GraphicsBlock = Nothing
        Dim objfids() As Integer
        Dim inFindGraphy As Boolean
        ' Collection indices start at 1, so this loop skips the first entry of midps.
        For i As Integer = 2 To midps.Count
            inFindGraphy = False
            Dim vPs As PointDouble
            Dim graphy1 As GraphicsBlock = CadObj.GetObjValue(CType(midps(i), UserPoint).fno, CType(midps(i), UserPoint).fid)
            If graphy1 Is Nothing Then Continue For
            Dim mbr1 As New MBRVar
            GetMbrValue(graphy1, mbr1)
            objfids = Nothing
            ' Wall-layer objects near the entity are searched on QCNO + 1 first; QCNO + 2 is
            ' searched only if this pass finds no overlapping object.
            CadObj.GetLayerObj(QCNO + 1, mbr1.XMin, mbr1.YMin, mbr1.XMax, mbr1.YMax, objfids, True)
            Dim objfid As Integer = 0
            If Not objfids Is Nothing Then
                For Each objfid In objfids
                    retGraphy = CadObj.GetObjValue(QCNO + 1, objfid)
                    If retGraphy Is Nothing Then Continue For
                    If IsOverLineGraphy(retGraphy, graphy1) Then
                        Dim aRec As New GraphyRec
                        ' The fid found on QCNO + 1 is used to read the wall record on QCNO, so
                        ' that object and the wall share a fid.
                        Dim aGraphy As GraphicsBlock = CadObj.GetObjValue(QCNO, objfid, aRec)
                        ' A missing wall or a type of -1 ends the search for this entity without a
                        ' decision.
                        If aGraphy Is Nothing OrElse aRec.type = -1 Then
                            inFindGraphy = True
                            Exit For
                        End If
                        ' A wall whose thickness from GetWallPlyByType is 0 is passed over in the
                        ' same way.
                        Dim ply As Integer = GetWallPlyByType(aRec.type)
                        If ply = 0 Then
                            inFindGraphy = True
                            Exit For
                        End If

                        Dim ept1 As PointDouble
                        Dim ept2 As PointDouble
                        aGraphy.GetBegEndPoint(ept1, ept2)
                        Dim inPath1 As Boolean = False
                        Dim inPath2 As Boolean = False
                        inPath1 = IsOnObjPath(un, ept1)
                        inPath2 = IsOnObjPath(un, ept2)
                        ' Picks the point to test: an end not lying on the outline, ept1 if
                        ' neither lies on it, or the wall's midpoint if both do. Example: ends
                        ' (0,0) on the outline and (0,3000) off it send (0,3000) to the inside
                        ' test.
                        If Not inPath1 AndAlso Not inPath2 Then
                            If Not path.IsVisible(PointDblToPoint(ept1)) Then
                                Return True
                            End If
                        ElseIf Not inPath1 Then
                            If Not path.IsVisible(PointDblToPoint(ept1)) Then
                                Return True
                            End If
                        ElseIf Not inPath2 Then
                            If Not path.IsVisible(PointDblToPoint(ept2)) Then
                                Return True
                            End If
                        Else
                            ' Straight walls use the plain average of the ends; other shapes use
                            ' GetMidPt so the point lies on the curve.
                            Dim midPt As New PointDouble
                            If TypeOf aGraphy Is PolyLineBlock Then
                                midPt.X = (ept1.X + ept2.X) / 2
                                midPt.Y = (ept1.Y + ept2.Y) / 2
                            Else
                                midPt = GetMidPt(aGraphy, ept1, ept2)
                            End If

                            If Not path.IsVisible(PointDblToPoint(midPt)) Then
                                Return True
                            End If
                        End If
                        ' The first overlapping wall that gets this far ends the whole method,
                        ' even if later entities would disagree.
                        Return False
                    End If
                Next
            End If
            ' Once an entity has been dealt with on QCNO + 1, the QCNO + 2 search is skipped and
            ' the loop moves to the next entity.
            If inFindGraphy Then Continue For
            objfids = Nothing
            ' Second pass, with the same rules, on QCNO + 2; its objects are also resolved to the
            ' wall record on QCNO by fid.
            CadObj.GetLayerObj(QCNO + 2, mbr1.XMin, mbr1.YMin, mbr1.XMax, mbr1.YMax, objfids, True)
            objfid = 0
            If Not objfids Is Nothing Then
                For Each objfid In objfids
                    retGraphy = CadObj.GetObjValue(QCNO + 2, objfid)
                    If retGraphy Is Nothing Then Continue For
                    If IsOverLineGraphy(retGraphy, graphy1) Then
                        Dim aRec As New GraphyRec
                        Dim aGraphy As GraphicsBlock = CadObj.GetObjValue(QCNO, objfid, aRec)
                        If aGraphy Is Nothing OrElse aRec.type = -1 Then
                            inFindGraphy = True
                            Exit For
                        End If
                        Dim ply As Integer = GetWallPlyByType(aRec.type)
                        If ply = 0 Then
                            inFindGraphy = True
                            Exit For
                        End If
                        Dim ept1 As PointDouble
                        Dim ept2 As PointDouble
                        aGraphy.GetBegEndPoint(ept1, ept2)
                        Dim inPath1 As Boolean = False
                        Dim inPath2 As Boolean = False
                        inPath1 = IsOnObjPath(un, ept1)
                        inPath2 = IsOnObjPath(un, ept2)
                        If Not inPath1 AndAlso Not inPath2 Then
                            If Not path.IsVisible(PointDblToPoint(ept1)) Then
                                Return True
                            End If
                        ElseIf Not inPath1 Then
                            If Not path.IsVisible(PointDblToPoint(ept1)) Then
                                Return True
                            End If
                        ElseIf Not inPath2 Then
                            If Not path.IsVisible(PointDblToPoint(ept2)) Then
                                Return True
                            End If
                        Else
                            Dim midPt As New PointDouble
                            If TypeOf aGraphy Is PolyLineBlock Then
                                midPt.X = (ept1.X + ept2.X) / 2
                                midPt.Y = (ept1.Y + ept2.Y) / 2
                            Else
                                midPt = GetMidPt(aGraphy, ept1, ept2)
                            End If

                            If Not path.IsVisible(PointDblToPoint(midPt)) Then
                                Return True
                            End If
                        End If
                        Return False
                    End If
                Next
            End If
        Next
        ' Reached only when no entity produced a decision, for example when no wall overlaps any
        ' of them.
        Return True
        Finally
            ' The GraphicsPath holds unmanaged resources, so it is disposed on every exit,
            ' including the early returns inside the loop.
            path.Dispose()
        End Try
    End Function
End Class
