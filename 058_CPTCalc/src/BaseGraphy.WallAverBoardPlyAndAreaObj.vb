' Computes, for one wall, the length-weighted average height over which girders, floors of class
' "垫层" and other crossing members overlap it vertically. Each crossing element is turned into a
' plan-view area and overlaid with the wall midline, and every resulting piece is stored in
' ColLine as four consecutive entries: segment, top height, bottom height, element id.
' GetOrderObjParam reorders this list into colNewLine with the same four-entry stride, and the
' final loop reads it back in that layout. The GetAreaObj overloads build the band or rectangle
' areas used for the overlays, and the Is* helpers classify elements by their component class
' name.
Imports Autodesk.Revit
Imports CADLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports ProjectXmlAndImge.GetClass
Imports GraphicsMathLib.LayerObjectClass
Imports ProjectXmlAndImge.BArray
Imports Func.SingletonInstance
Imports ElevationLib.MemoryProperDataClass

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取墙体各种子构件的平均厚度
    ''' </summary>
    Public Function GetWallAverBoardPly(ByVal wall As DB.Element, ByVal colCrossKQPole As Collection, ByVal colCrossGirder As Collection,
                                 ByVal colCrossFloor As Collection, ByVal colCrossWall As Collection, ByRef col3DCheckId As Collection, Optional ByRef IsHaveGirder As Boolean = False) As Double
        Dim ColLine As New Collection
        Dim TopZ As Integer = 0, BottomZ As Integer = 0
        ' TopZ and BottomZ are the wall's absolute top and bottom heights. Every later height test
        ' compares against them in the millimetre scale produced by the 304.8 foot-to-millimetre
        ' factor.
        GetWallAbsoluteUDHeight(wall.Document, wall, TopZ, BottomZ)
        ' The type thickness is preferred; a zero result falls back to the instance width
        ' converted from feet to millimetres and stored as an Integer. The cast to DB.Wall fails
        ' for non-wall elements.
        Dim ThisPly As Integer = GetWallPlyByType(m_Doc, wall)
        If ThisPly = 0 Then
            ThisPly = CType(wall, DB.Wall).Width * 304.8
        End If
        Dim DblObj As GraphicsBlock = GetWallMidlineObj(wall)
        DblObj.CalcLen()
        Dim AreaObj As GraphicsBlock = GetWallGraphy(wall)
        Dim juf As New Judgement
        '添加跟墙体相交的主梁
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As DB.Element In colCrossGirder
                '必须是主梁
                If juf.IsMainGirder(m_Doc, girder) Then
                    Dim GTopZ As Integer = 0, GBottomZ As Integer = 0
                    Dim DblGrider As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_Doc, m_app, girder)
                    ' A girder factor within 0.0001 of 1 takes its heights directly from
                    ' GetQFAbsoluteUDHeight. Note that this call passes bottom before top.
                    If Math.Abs(GriderClass.GetGirderXS(DblGrider, girder) - 1) < 0.0001 Then
                        Call GetQFAbsoluteUDHeight(m_Doc, m_app, girder, GBottomZ, GTopZ)
                    Else
                        '获取梁上下顶标高
                        Dim BndBox = girder.BoundingBox(m_Doc.GetElement(girder.OwnerViewId))
                        Dim TopHeight As Double = BndBox.Max.Z * 304.8
                        Dim BottomHeight As Double = BndBox.Min.Z * 304.8
                        Dim MidHeight As Double = (TopHeight + BottomHeight) / 2
                        Dim thisGridHeight As Integer = 0
                        Call GetGriderHeight(m_Doc, girder, thisGridHeight, 0, m_app)
                        GTopZ = MidHeight + thisGridHeight / 2
                        GBottomZ = MidHeight - thisGridHeight / 2
                        ' The band is then shifted so its top equals the wall top. For example, a
                        ' computed top of 2800 against a wall top of 3000 moves both ends up by
                        ' 200. Assigning to the Integer variables rounds the results.
                        Dim CL As Double = TopZ - GTopZ
                        GTopZ = GTopZ + CL
                        GBottomZ = GBottomZ + CL
                    End If
                    '必段相交还要平行，有可能梁在墙的洞口上
                    If BaseGraphy.IsCross(TopZ, BottomZ, GTopZ, GBottomZ) AndAlso LayerObjectClass.IsParallelObj(DblObj, DblGrider) Then
                        Dim ZTopZ As Integer = 0, ZBottomZ As Integer = 0
                        Call GetGriderHeight(m_Doc, girder, ZBottomZ, ZTopZ, m_app)
                        ' Half of the value returned in the fourth GetGriderHeight argument is the
                        ' offset on each side of the girder line. The girder band is therefore
                        ' that full value wide.
                        Dim GriderArea As GraphicsBlock = GetAreaObj(DblGrider, ZTopZ / 2)
                        ' GetAreaObj returns Nothing for line types other than polylines and arcs,
                        ' so such girders are skipped.
                        If GriderArea Is Nothing Then
                            Continue For
                        End If
                        If OverlayClass.IsOverGraphy1(AreaObj, GriderArea) Then
                            Dim retObj As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, GriderArea, retObj)
                            If Not retObj Is Nothing Then
                                Dim SumLen As Double = 0
                                For Each na As GraphicsBlock In retObj
                                    SumLen += na.CalcLen()
                                    IsHaveGirder = True
                                    ' Each overlap piece is appended as a four-entry record. The
                                    ' girder's vertical band is recorded here, not the wall's.
                                    ColLine.Add(na)
                                    ColLine.Add(GTopZ)
                                    ColLine.Add(GBottomZ)
                                    ColLine.Add(girder.Id.IntegerValue)
                                Next
                            End If
                        End If

                    End If
                End If
            Next
        End If
        '添加跟墙体相交的垫层
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each element As DB.Element In colCrossFloor
                ' Only floors whose class name is "垫层" are used. Their heights follow the same
                ' rule as girders: either read directly when the board factor is 1, or centred on
                ' the bounding box and shifted flush with the wall top.
                If GetComponentClassName(element, m_Doc) = "垫层" Then
                    Dim TTopZ As Integer = 0
                    Dim TBottomZ As Integer = 0
                    If Math.Abs(BoardClass.GetBoardXS(element.Document, m_app, element, False) - 1) < 0.0001 Then
                        GetBoardAbsoluteUDHeight(m_Doc, element, TTopZ, TBottomZ)
                    Else
                        '获取垫层上下顶标高
                        Dim BndBox = element.BoundingBox(m_Doc.GetElement(element.OwnerViewId))
                        Dim TopHeight As Double = BndBox.Max.Z * 304.8
                        Dim BottomHeight As Double = BndBox.Min.Z * 304.8
                        Dim MidHeight As Double = (TopHeight + BottomHeight) / 2
                        ' The floor thickness comes from its type and is split evenly above and
                        ' below the bounding-box centre.
                        Dim thisBoardHeight As Double = GetBoardPlyByType(m_Doc, element)
                        TTopZ = MidHeight + thisBoardHeight / 2
                        TBottomZ = MidHeight - thisBoardHeight / 2
                        Dim CL As Double = TopZ - TTopZ
                        TTopZ = TTopZ + CL
                        TBottomZ = TBottomZ + CL
                    End If
                    If BaseGraphy.IsCross(TopZ, BottomZ, TTopZ, TBottomZ) Then
                        ' The floor's plan area is taken from its bottom face and must overlap the
                        ' wall footprint before the midline is clipped against it.
                        Dim GriderArea As GraphicsBlock = GetBoardBottomAreaObj(element)
                        If Not GriderArea Is Nothing AndAlso OverlayClass.IsOverGraphy1(AreaObj, GriderArea) Then
                            Dim retObj As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, GriderArea, retObj)
                            If Not retObj Is Nothing Then
                                Dim SumLen As Double = 0
                                For Each na As GraphicsBlock In retObj
                                    If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                                        SumLen += na.CalcLen()
                                    End If
                                    ColLine.Add(na)
                                    ColLine.Add(TTopZ)
                                    ColLine.Add(TBottomZ)
                                    ColLine.Add(element.Id.IntegerValue)
                                Next
                            End If
                        End If

                    End If
                End If
            Next
        End If
        '添加跟墙体相交的柱子
        If Not colCrossKQPole Is Nothing AndAlso colCrossKQPole.Count > 0 Then
            For Each element As DB.Element In colCrossKQPole
                Dim PTopZ As Integer = 0
                Dim PBottomZ As Integer = 0
                GetPoleAbsoluteUDHeight(m_Doc, element, PTopZ, PBottomZ)
                Dim BBIsCross As Integer = 0
                ' IsCross fills BBIsCross, which is used immediately below to decide whether the
                ' pole reaches high enough.
                If Not BaseGraphy.IsCross(TopZ, BottomZ, PTopZ, PBottomZ, BBIsCross) Then
                    Continue For
                End If
                ' A pole counts only if its top is at or above the wall top, or if the value
                ' IsCross wrote is at least the wall's full height.
                If PTopZ >= TopZ OrElse BBIsCross >= TopZ - BottomZ Then
                    Dim ObjArea As GraphicsBlock = Nothing
                    If GetComponentAreaGraphy(m_Doc, m_app, element, ObjArea) Then
                        ' Poles without an area, or with zero or negative area, are ignored before
                        ' the overlay test.
                        If Not ObjArea Is Nothing AndAlso Not ObjArea.CalcArea() <= 0 AndAlso OverlayClass.IsOverGraphy1(AreaObj, ObjArea) Then
                            Dim retObj As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, ObjArea, retObj)
                            If Not retObj Is Nothing Then
                                For Each na As GraphicsBlock In retObj
                                    ColLine.Add(na)
                                    ColLine.Add(PTopZ)
                                    ColLine.Add(PBottomZ)
                                    ColLine.Add(element.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Dim WallClassName As String = GetComponentClassName(wall, m_Doc)
        Dim begpttemp As New CadLib.PointDouble
        Dim endpttemp As New CadLib.PointDouble
        DblObj.GetBegEndPoint(begpttemp, endpttemp)
        '加上相交的墙体

        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
            For Each element As DB.Element In colCrossWall
                ' Elements that Judgement does not recognise as walls are dropped, and crossing
                ' walls must overlap this wall's height band.
                If Not juf.IsWall(m_Doc, element) Then
                    Continue For
                End If
                Dim WTopZ As Integer = 0
                Dim WBottomZ As Integer = 0
                GetWallAbsoluteUDHeight(m_Doc, element, WTopZ, WBottomZ)
                '先过滤有没有高度交集
                Dim BBIsCross As Integer = 0
                If Not BaseGraphy.IsCross(TopZ, BottomZ, WTopZ, WBottomZ, BBIsCross) Then
                    Continue For
                End If
                Dim cDblObj As GraphicsBlock = GetWallMidlineObj(element)
                Dim ctempBegPt As New CadLib.PointDouble
                Dim ctempEndPt As New CadLib.PointDouble
                cDblObj.GetBegEndPoint(ctempBegPt, ctempEndPt)
                Dim cWallClassName As String = GetComponentClassName(element, m_Doc)
                Dim cWallGraphy = GetWallGraphy(element)
                '先剔除端头碰到的墙体
                If IsSamePoint(ctempBegPt, begpttemp) OrElse IsSamePoint(ctempEndPt, begpttemp) OrElse
                    IsSamePoint(ctempBegPt, endpttemp) OrElse IsSamePoint(ctempEndPt, endpttemp) Then
                    ' A crossing wall whose midline shares any endpoint with this wall's midline
                    ' is skipped. Walls that only meet end to end contribute nothing.
                    Continue For
                End If

                '再区分是不是端头碰在了相邻墙体中间
                If LayerObjectClass.IsVisible(cWallGraphy, begpttemp) OrElse LayerObjectClass.IsVisible(cWallGraphy, endpttemp) Then
                    ' This branch handles the case where one of this wall's midline ends lies
                    ' inside the other wall's footprint. Here the other wall is only considered
                    ' when the class pairing holds: both IsTWall, both IsQWall, IsQWall with
                    ' IsTWall, or an identical class name.
                    If (IsTWall(wall) AndAlso IsTWall(element)) OrElse (IsQWall(wall) AndAlso IsQWall(element)) OrElse (IsQWall(wall) AndAlso IsTWall(element)) OrElse WallClassName = cWallClassName Then
                        ' A non-parallel wall always contributes the part of this midline inside
                        ' its footprint.
                        If LayerObjectClass.IsParallelObj(DblObj, cDblObj) <> True Then
                            '取交集生成图元
                            Dim retObj1 As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                            If Not retObj1 Is Nothing Then
                                For Each na As GraphicsBlock In retObj1
                                    ColLine.Add(na)
                                    ColLine.Add(WTopZ)
                                    ColLine.Add(WBottomZ)
                                    ColLine.Add(element.Id.IntegerValue)
                                Next
                            End If
                        ElseIf juf.IsSameTypeWall(m_Doc, element, wall) Then
                            '相同类型的墙体要判断方向
                            If GetWallPlyByType(m_Doc, element) > GetWallPlyByType(m_Doc, wall) Then
                                ' For parallel walls of the same type, the overlap is counted only
                                ' when the other wall is thicker. A parallel wall of a different
                                ' type contributes nothing.
                                Dim retObj1 As GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                                If Not retObj1 Is Nothing Then
                                    For Each na As GraphicsBlock In retObj1
                                        ColLine.Add(na)
                                        ColLine.Add(WTopZ)
                                        ColLine.Add(WBottomZ)
                                        ColLine.Add(element.Id.IntegerValue)
                                    Next
                                End If
                            ElseIf GetWallPlyByType(m_Doc, element) = GetWallPlyByType(m_Doc, wall) AndAlso element.Id < wall.Id Then
                                Dim retObj1 As GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                                If Not retObj1 Is Nothing Then
                                    For Each na As GraphicsBlock In retObj1
                                        ColLine.Add(na)
                                        ColLine.Add(WTopZ)
                                        ColLine.Add(WBottomZ)
                                        ColLine.Add(element.Id.IntegerValue)
                                    Next
                                End If
                            End If
                        Else
                            '取交集生成图元
                            Dim retObj1 As GraphicsBlock() = Nothing
                            ' When the class pairing fails, the overlap is added without any
                            ' direction or thickness test.
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                            If Not retObj1 Is Nothing Then
                                For Each na As GraphicsBlock In retObj1
                                    ColLine.Add(na)
                                    ColLine.Add(WTopZ)
                                    ColLine.Add(WBottomZ)
                                    ColLine.Add(element.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Else
                    '两端不碰的墙相交的面积，应该要判断相交的面积宽度后者大于自己的才加到一起面积叠加
                    '走到这里的都是无相交端头点的墙
                    '再区分是不是端头碰在了相邻墙体中间
                    If Not LayerObjectClass.IsVisible(AreaObj, ctempBegPt) AndAlso Not LayerObjectClass.IsVisible(AreaObj, ctempEndPt) Then
                        ' In this branch, neither end of this wall lies in the other wall. The
                        ' overlap is used only if neither end of the other wall lies in this
                        ' wall's footprint, meaning the walls pass through each other; a matching
                        ' class pair additionally requires IsBigger to be true.
                        If (IsTWall(wall) AndAlso IsTWall(element)) OrElse (IsQWall(wall) AndAlso IsQWall(element)) OrElse WallClassName = cWallClassName Then
                            If IsBigger(wall, element) Then
                                Dim retObj1 As GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                                If Not retObj1 Is Nothing Then
                                    For Each na As GraphicsBlock In retObj1
                                        ColLine.Add(na)
                                        ColLine.Add(WTopZ)
                                        ColLine.Add(WBottomZ)
                                        ColLine.Add(element.Id.IntegerValue)
                                    Next
                                End If
                            End If

                        Else
                            '取交集生成图元
                            Dim retObj1 As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, DblObj, cWallGraphy, retObj1)
                            If Not retObj1 Is Nothing Then
                                For Each na As GraphicsBlock In retObj1
                                    ColLine.Add(na)
                                    ColLine.Add(WTopZ)
                                    ColLine.Add(WBottomZ)
                                    ColLine.Add(element.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '分段
        Dim colNewLine As Collection = Nothing
        ' GetOrderObjParam turns the unordered four-entry records in ColLine into colNewLine. The
        ' loop below reads colNewLine with the same layout, using 1-based Collection indices i to
        ' i+3.
        GetOrderObjParam(DblObj, ColLine, colNewLine)
        Dim SumZ As Double = 0

        ' No records produces an average of 0 rather than a division.
        If colNewLine Is Nothing OrElse colNewLine.Count = 0 Then
            GetWallAverBoardPly = 0
        Else
            Dim DblArea As Double = 0
            Dim UnDblArea As Double = 0
            If Not colNewLine Is Nothing AndAlso colNewLine.Count > 0 Then
                Dim maxline As Integer = colNewLine.Count
                For i = 1 To maxline Step 4
                    '双标区分
                    If colNewLine(i + 3) <> 0 Then
                        ' Records with id 0 contribute to neither sum, so their length stays in
                        ' the denominator. Pieces from the pole classes listed here, or from
                        ' elements with an empty class name, are subtracted from the wall length
                        ' instead of being averaged.
                        Dim strClass As String = GetComponentClassName(m_Doc.GetElement(New DB.ElementId(CInt(colNewLine(i + 3)))), m_Doc)
                        If strClass = "楼梯柱" OrElse strClass = "矩形柱" OrElse strClass = "构造柱" OrElse strClass = "花岗岩柱子" OrElse strClass = "" Then
                            UnDblArea = UnDblArea + (CType(colNewLine(i), GraphicsBlock).CalcLen())
                            Continue For
                        End If
                        '如果是墙则添加墙的长度
                        If juf.IsWall(m_Doc, m_Doc.GetElement(New DB.ElementId(CInt(colNewLine(i + 3))))) Then
                            ' Pieces from crossing walls are likewise removed from the averaging
                            ' length.
                            UnDblArea = UnDblArea + (CType(colNewLine(i), GraphicsBlock).CalcLen())
                            Continue For
                        End If
                        Dim IsCrossInt As Integer = 0
                        ' Every other piece adds its length times ThisPly times the overlap value
                        ' IsCross writes into IsCrossInt.
                        If BaseGraphy.IsCross(TopZ, BottomZ, colNewLine(i + 1), colNewLine(i + 2), IsCrossInt) Then
                            DblArea = DblArea + (CType(colNewLine(i), GraphicsBlock).CalcLen() * ThisPly * IsCrossInt)
                            ' The id is used as the Collection key, and the Contains check avoids
                            ' the error that Add raises on a duplicate key.
                            If Not col3DCheckId.Contains(colNewLine(i + 3).ToString) Then col3DCheckId.Add(colNewLine(i + 3), colNewLine(i + 3).ToString)
                        End If
                    End If
                Next
            End If
            ' ThisPly appears in both numerator and denominator, so the result is sum(length ×
            ' overlap) divided by (wall length − excluded length). For example, a 6000 mm wall
            ' with one 6000 mm girder piece overlapping by 500 gives 6000·200·500 / (200·6000) =
            ' 500.
            SumZ = ThisPly * (DblObj.CalcLen() - UnDblArea)
            If SumZ > 0 Then
                GetWallAverBoardPly = DblArea / SumZ
            Else
                GetWallAverBoardPly = 0
            End If
        End If
    End Function
    ''' <summary>
    ''' 获取构件水平投影面积图元
    ''' </summary>
    Public Shared Function GetAreaObj(ByVal LineObj As GraphicsBlock, ByVal ply As Integer) As GraphicsBlock
        ' A polyline becomes a closed band offset ply to each side of its start-to-end chord. An
        ' arc becomes an annular sector between radius − ply and radius + ply. Any other type, or
        ' Nothing, yields Nothing.
        If LineObj Is Nothing Then
            GetAreaObj = Nothing
        ElseIf TypeOf LineObj Is PolyLineBlock Then
            Dim begpt As New PointDouble
            Dim endpt As New PointDouble
            LineObj.GetBegEndPoint(begpt, endpt)
            Dim line1(1) As PointDouble
            line1(0) = begpt
            line1(1) = endpt
            Dim line2(1) As PointDouble
            line2(0) = begpt
            line2(1) = endpt
            ' Shifting the same endpoints by +ply and −ply gives a band 2·ply wide. For example,
            ' ply 100 yields a 200-wide rectangle.
            MoveByCross(line1(0), line1(1), ply)
            MoveByCross(line2(0), line2(1), -ply)
            ' The corners run along one side and back along the other, and the first point is
            ' repeated so the polygon is closed.
            Dim ggg(4) As PointDouble
            ggg(0) = line1(0)
            ggg(1) = line2(0)
            ggg(2) = line2(1)
            ggg(3) = line1(1)
            ggg(4) = ggg(0)
            GetAreaObj = ConstructGraphy(ggg)
        ElseIf TypeOf LineObj Is ArcBlock Then
            Dim SLine(1) As PolyLineBlock
            Dim Arcs(1) As ArcBlock
            ' The arc's centre and radius are derived from its bounding rectangle rather than read
            ' from the arc.
            Dim ZXXPt As PointDouble = GetOriginPtByMbr(LineObj.DblMbr)
            Dim Radus As Double = GetRadiusByMbr(LineObj.DblMbr)
            ' The start and end angles are swapped and mirrored as 360 minus the angle. The two
            ' radial end lines and the inner and outer arcs are all built in that mirrored angle
            ' range.
            Dim strang As Double = 360 - CType(LineObj, ArcBlock).EndAng
            Dim endang As Double = 360 - CType(LineObj, ArcBlock).StartAng
            Dim begpt As PointDouble = GetExtendPt(ZXXPt, strang, Radus + ply)
            Dim endpt As PointDouble = GetExtendPt(ZXXPt, strang, Radus - ply)
            SLine(0) = ConstructGraphy(begpt, endpt)
            begpt = GetExtendPt(ZXXPt, endang, Radus + ply)
            endpt = GetExtendPt(ZXXPt, endang, Radus - ply)
            SLine(1) = ConstructGraphy(begpt, endpt)
            Arcs(0) = ConstructGraphy1(ZXXPt, Radus + ply, strang, endang)
            Arcs(1) = ConstructGraphy1(ZXXPt, Radus - ply, strang, endang)
            GetAreaObj = ConstructGraphy(SLine, Arcs)
        Else
            GetAreaObj = Nothing
        End If
    End Function


    ''' <summary>
    ''' Builds a closed rectangle of the given width and height centred on pt, rotated about pt. The
    ''' function has no declared return type, so it returns Object.
    ''' </summary>
    Public Shared Function GetAreaObj(ByVal pt As PointDouble, ByVal rotation As Double, ByVal width As Double, ByVal height As Double)
        '生成Area
        Dim poopt(4) As PointDouble
        ' The half sizes place each corner relative to the centre before the corner is rotated
        ' about the centre by the given rotation.
        Dim wid As Double = width / 2
        Dim hed As Double = height / 2
        '左下方点
        poopt(0) = New PointDouble(pt.X - wid, pt.Y - hed)
        RotatePoint(poopt(0), rotation, pt)
        '右下方点
        poopt(1) = New PointDouble(pt.X + wid, pt.Y - hed)
        RotatePoint(poopt(1), rotation, pt)
        '右上方点
        poopt(2) = New PointDouble(pt.X + wid, pt.Y + hed)
        RotatePoint(poopt(2), rotation, pt)
        '左上方点
        poopt(3) = New PointDouble(pt.X - wid, pt.Y + hed)
        RotatePoint(poopt(3), rotation, pt)
        ' Repeating the first corner closes the polygon for ConstructGraphy.
        poopt(4) = poopt(0)
        Return ConstructGraphy(poopt)
    End Function

    ''' <summary>
    ''' Returns True only when the component class name is exactly "梁板式筏基".
    ''' </summary>
    Private Function IsLBQHJD(ByVal elem As DB.Element) As Boolean
        If GetComponentClassName(elem, m_Doc) = "梁板式筏基" Then
            IsLBQHJD = True
        Else
            IsLBQHJD = False
        End If
    End Function


    ''' <summary>
    ''' True for the three column class names checked here. The average-thickness loop additionally
    ''' treats "花岗岩柱子" and empty class names as excluded columns.
    ''' </summary>
    Private Function IsPole(ByVal elem As DB.Element) As Boolean
        Dim strClass As String = GetComponentClassName(elem, m_Doc)
        If strClass = "楼梯柱" OrElse strClass = "矩形柱" OrElse strClass = "构造柱" Then
            IsPole = True
        Else
            IsPole = False
        End If
    End Function

    ''' <summary>
    ''' True only for the class names "砖墙", "防火墙" and "加气混凝土砌块墙". GetWallAverBoardPly uses it to
    ''' decide which wall pairs get the thickness and direction tests.
    ''' </summary>
    Public Function IsTWall(ByVal elem As DB.Element) As Boolean
        Dim strClass As String = GetComponentClassName(elem, m_Doc)
        If strClass = "砖墙" OrElse strClass = "防火墙" OrElse strClass = "加气混凝土砌块墙" Then
            IsTWall = True
        Else
            IsTWall = False
        End If
    End Function
End Class
