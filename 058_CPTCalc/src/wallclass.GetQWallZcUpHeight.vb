' Derives a whole-number height for a wall's upper extent and measures the plan area of a
' footprint roof. The two height functions have the same body and differ only in where the mode is
' read: GetMethodValue or GetMethodQDValue, with the same A5Methods key. Depending on the mode, a
' height function returns the wall's own upheight, returns the elevation of the next level, or
' scans the boards and girders passed in by the caller. In the scan, only elements whose height
' range crosses the wall's downHeight..upheight range and whose plan area overlaps the wall
' outline are kept. GetRoofMQArea flattens roof profiles into 2D blocks and sums CalcArea over
' them. GetTowObjDist measures the offset between two line blocks or between two arc blocks.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports System.Data.SqlClient
Imports CPTCalc.EnumAllType
Imports CADLib.ACAD
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports TJCptXmlReader
Imports CPTCalc.WallSegmentClass
Imports CPTCalc.ExtWallClass
Imports CPTCalc.IntWallClass
Imports CPTCalc.GirderModule


Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '---------------------------------------------------------------------------------------
    Private Function GetQWallZcUpHeight(elem As Element, colCrossFloor As Collection, colCrossGirder As Collection,
                                        listLevels As List(Of Element)) As Integer
        ' The mode decides which branch produces the height. grPL, the wall's plan block, is
        ' tested for overlap against boards and girders, and grWallMid is used for the parallel
        ' and perpendicular tests against girder lines.
        Dim method As CalcMethod = GetMethodValue(A5Methods.天棚底标高_底标高)
        Dim grPL As GraphicsBlock = GetWallGraphy(elem)
        Dim grWallMid As GraphicsBlock = GetWallMidlineObj(elem)
        Select Case method.mode
            Case A5Method1.最低板底标高_裙墙底标高  '最低的梁板底标高
                ' The wall keeps its own top only when both collections are null or empty. If just
                ' one of them has items, the scan below still runs.
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                        Return upheight '20140125
                    End If
                End If
                ' The running minimum starts at Integer.MaxValue, so the first qualifying board or
                ' girder replaces it. hasGirder stays True until something qualifies, and it is
                ' cleared by boards as well as girders.
                Dim minUDHeight As Double = Integer.MaxValue
                Dim hasGirder As Boolean = True
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0 Then
                    Dim grBD As GraphicsBlock = Nothing
                    For Each elem1 As Element In colCrossFloor
                        Dim BoardUpheight As Double = 0
                        Dim BoardDownheight As Double = 0
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                        ' A board is used only if its absolute top/bottom range crosses the wall's
                        ' downHeight..upheight range and its bottom-area block overlaps the wall
                        ' block. A Nothing block skips the board.
                        If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                            '20139222添加判断板与墙面相交
                            grBD = GetBoardBottomAreaObj(elem1)
                            If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                                '满足 设置
                                Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                                Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                                Dim uh As Double = 0
                                ' When the board's xs factor is 1 (within 1e-5), its bottom height
                                ' is used directly. Otherwise the bottom is the midpoint of the
                                ' board's range less half of ply/xs. Example: up 3000, down 2880,
                                ' ply 120, xs 2 gives 2940 - 30 = 2910.
                                If Math.Abs(xs - 1) < 0.00001 Then
                                    uh = BoardDownheight
                                Else
                                    uh = (BoardDownheight + BoardUpheight) / 2 - (ply / xs) / 2
                                End If
                                If uh < minUDHeight Then
                                    minUDHeight = uh
                                End If
                                hasGirder = False
                            End If
                        End If
                    Next
                End If
                If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each elem2 As Element In colCrossGirder
                        ' Girders that GetComponentClassName classifies as GirderStair are skipped
                        ' entirely.
                        If Not MemoryProperDataClass.GetComponentClassName(elem2, elem2.Document,
                                                                           CptCadParamRes._y楼梯梯梁) = ComponentClass.GirderStair Then
                            Dim grGC As GraphicsBlock = GriderClass.GetGirderLine(elem2)
                            ' A girder line goes on to the height and overlap tests only if
                            ' IsParallelObj reports it parallel to the wall midline and
                            ' IsVirticalObj does not report it perpendicular.
                            If LayerObjectClass.IsParallelObj(grGC, grWallMid) AndAlso Not LayerObjectClass.IsVirticalObj(grGC, grWallMid) Then
                                Dim BoardUpheight As Double = 0
                                Dim BoardDownheight As Double = 0
                                ' The out arguments here are passed bottom first and top second,
                                ' which is the reverse of the GetBoardAbsoluteUDHeight call above.
                                ' Keep this order when editing.
                                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem2, BoardDownheight,
                                                                            BoardUpheight)
                                If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                                    '20139222添加判断梁与墙面相交
                                    Dim grGD As GraphicsBlock = ConstructGirderAreaObj(elem2)
                                    If (Not grGD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grGD) Then
                                        '满足 设置
                                        If BoardDownheight < minUDHeight Then
                                            minUDHeight = BoardDownheight
                                        End If
                                        hasGirder = False
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
                ' When nothing qualified, the wall's own top is returned instead of the MaxValue
                ' start value.
                If hasGirder = True Then '20140226
                    Return upheight
                End If
                ' CType from Double rounds to the nearest integer, and halves go to the even
                ' neighbour. For example, 2910.5 becomes 2910.
                Return CType(minUDHeight, Integer)
            ' Average mode uses boards only, and colCrossGirder is ignored.
            Case A5Method1.平均板底标高_裙墙底标高
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    Return upheight
                End If
                Dim grBD As GraphicsBlock = Nothing
                Dim totalUDHeight As Double = 0
                Dim hasBDNum As Integer = 0
                For Each elem1 As Element In colCrossFloor
                    Dim BoardUpheight As Double = 0
                    Dim BoardDownheight As Double = 0
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                    If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                        '20139222添加判断板与墙面相交
                        grBD = GetBoardBottomAreaObj(elem1)
                        If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                            '满足 设置
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                            Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                            Dim uh As Double = 0
                            If Math.Abs(xs - 1) < 0.00001 Then
                                uh = BoardDownheight
                            Else
                                ' The bottom is derived the same way as in the lowest mode, but
                                ' each value is summed and counted instead of compared.
                                uh = (BoardDownheight + BoardUpheight) / 2 - (ply / xs) / 2
                            End If
                            hasBDNum += 1
                            totalUDHeight = totalUDHeight + uh
                        End If
                    End If
                Next
                ' Checking for zero qualifying boards prevents a division by zero below.
                If hasBDNum = 0 Then
                    Return upheight
                End If
                ' Example: qualifying bottoms of 2900 and 2915 average to 2907.5, which rounds to
                ' 2908.
                Return CType(totalUDHeight / hasBDNum, Integer)
            Case A5Method1.墙顶标高_裙墙底标高
                ' This mode keeps the wall's own top without any lookup.
                Return upheight
            Case A5Method1.指定裙墙底标高
                Dim level As Element = m_doc.GetElement(elem.LevelId)
                Dim nextLevel As Element = Nothing
                ' GetLowerUpperLevel fills nextLevel from listLevels for the wall's level. The
                ' lower-level slot is passed as Nothing.
                Elevation.GetLowerUpperLevel(m_doc, level, listLevels, Nothing, nextLevel)
                ' When nextLevel is the wall's own level, upheight is returned instead of that
                ' level's elevation.
                If nextLevel.Id.IntegerValue = level.Id.IntegerValue Then
                    Return upheight
                End If
                ' Revit returns level elevation in feet, and multiplying by 304.8 converts it to
                ' millimetres. For example, 10 ft becomes 3048. The Decimal-to-Integer conversion
                ' then rounds to the nearest whole value.
                Return CType(CDec(nextLevel.Parameter(
                    BuiltInParameter.LEVEL_ELEV).AsDouble()*304.8), Integer)
            ' Highest mode uses boards only, like the average mode.
            Case A5Method1.最高板底标高_裙墙底标高   '最高
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    Return upheight
                End If
                ' The running maximum starts at Integer.MinValue, so the first qualifying board
                ' always replaces it.
                Dim maxUDHeight As Double = Integer.MinValue
                Dim grBD As GraphicsBlock = Nothing
                Dim hasBoard As Boolean = True
                For Each elem1 As Element In colCrossFloor
                    Dim BoardUpheight As Double = 0
                    Dim BoardDownheight As Double = 0
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                    If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then '20139222添加判断板与墙面相交
                        grBD = GetBoardBottomAreaObj(elem1)
                        If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                            '满足 设置
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                            Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                            Dim uh As Double = 0
                            ' This mirrors the lowest mode. With an xs of 1 the board's top is
                            ' used; otherwise the value is the midpoint plus half of ply/xs.
                            ' Example: up 3000, down 2880, ply 120, xs 2 gives 2940 + 30 = 2970.
                            If Math.Abs(xs - 1) < 0.00001 Then '20200117
                                uh = BoardUpheight
                            Else
                                uh = (BoardUpheight + BoardDownheight) / 2 + (ply / xs) / 2
                            End If
                            If uh > maxUDHeight Then
                                maxUDHeight = uh
                            End If
                            hasBoard = False
                        End If
                    End If
                Next
                ' If hasBoard is still True, no board both crossed and overlapped the wall, so
                ' upheight is returned rather than the MinValue start.
                If hasBoard = True Then
                    Return upheight
                End If
                Return CType(maxUDHeight, Integer)
            ' Any mode not listed above yields 0, not upheight.
            Case Else
                Return 0
        End Select
    End Function

    '---------------------------------------------------------------------------------------
    Private Function GetQWallZcUpHeightQD(elem As Element, colCrossFloor As Collection, colCrossGirder As Collection,
                                          listLevels As List(Of Element)) As Integer
        ' The logic matches GetQWallZcUpHeight branch for branch, and only the mode source
        ' differs. An edit to one function is not picked up by the other.
        Dim method As CalcMethod = GetMethodQDValue(A5Methods.天棚底标高_底标高)
        Dim grPL As GraphicsBlock = GetWallGraphy(elem)
        Dim grWallMid As GraphicsBlock = GetWallMidlineObj(elem)
        Select Case method.mode
            Case A5Method1.最低板底标高_裙墙底标高  '最低的梁板底标高
                ' Same early exit as above: the wall keeps upheight only when both collections are
                ' empty.
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                        Return upheight '20140125
                    End If
                End If
                ' The running minimum starts at Integer.MaxValue. hasGirder is cleared by any
                ' qualifying board or girder.
                Dim minUDHeight As Double = Integer.MaxValue
                Dim hasGirder As Boolean = True
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0 Then
                    Dim grBD As GraphicsBlock = Nothing
                    For Each elem1 As Element In colCrossFloor
                        Dim BoardUpheight As Double = 0
                        Dim BoardDownheight As Double = 0
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                        If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                            '20139222添加判断板与墙面相交
                            grBD = GetBoardBottomAreaObj(elem1)
                            If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                                '满足 设置
                                Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                                Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                                Dim uh As Double = 0
                                ' The board bottom is used directly when xs is 1; otherwise it is
                                ' the midpoint less half of ply/xs.
                                If Math.Abs(xs - 1) < 0.00001 Then
                                    uh = BoardDownheight
                                Else
                                    uh = (BoardDownheight + BoardUpheight) / 2 - (ply / xs) / 2
                                End If
                                If uh < minUDHeight Then
                                    minUDHeight = uh
                                End If
                                hasGirder = False
                            End If
                        End If
                    Next
                End If
                If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each elem2 As Element In colCrossGirder
                        ' Stair beams are skipped. The remaining girders must be parallel to the
                        ' midline and not perpendicular to it.
                        If Not MemoryProperDataClass.GetComponentClassName(elem2, elem2.Document,
                                                                           CptCadParamRes._y楼梯梯梁) = ComponentClass.GirderStair Then
                            Dim grGC As GraphicsBlock = GriderClass.GetGirderLine(elem2)
                            If LayerObjectClass.IsParallelObj(grGC, grWallMid) AndAlso Not LayerObjectClass.IsVirticalObj(grGC, grWallMid) Then
                                Dim BoardUpheight As Double = 0
                                Dim BoardDownheight As Double = 0
                                ' Arguments are passed bottom first, the same order as in the
                                ' other function.
                                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem2, BoardDownheight,
                                                                            BoardUpheight)
                                If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                                    '20139222添加判断梁与墙面相交
                                    Dim grGD As GraphicsBlock = ConstructGirderAreaObj(elem2)
                                    If (Not grGD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grGD) Then
                                        '满足 设置
                                        If BoardDownheight < minUDHeight Then
                                            minUDHeight = BoardDownheight
                                        End If
                                        hasGirder = False
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
                ' When no board or girder qualified, the wall top is returned.
                If hasGirder = True Then '20140226
                    Return upheight
                End If
                Return CType(minUDHeight, Integer)
            ' Average mode uses boards only.
            Case A5Method1.平均板底标高_裙墙底标高
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    Return upheight
                End If
                Dim grBD As GraphicsBlock = Nothing
                Dim totalUDHeight As Double = 0
                Dim hasBDNum As Integer = 0
                For Each elem1 As Element In colCrossFloor
                    Dim BoardUpheight As Double = 0
                    Dim BoardDownheight As Double = 0
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                    If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then
                        '20139222添加判断板与墙面相交
                        grBD = GetBoardBottomAreaObj(elem1)
                        If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                            '满足 设置
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                            Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                            Dim uh As Double = 0
                            If Math.Abs(xs - 1) < 0.00001 Then
                                uh = BoardDownheight
                            Else
                                uh = (BoardDownheight + BoardUpheight) / 2 - (ply / xs) / 2
                            End If
                            hasBDNum += 1
                            totalUDHeight = totalUDHeight + uh
                        End If
                    End If
                Next
                ' If no boards qualified, the function falls back to upheight before dividing.
                If hasBDNum = 0 Then
                    Return upheight
                End If
                ' The average is rounded to the nearest integer, with halves going to the even
                ' neighbour.
                Return CType(totalUDHeight / hasBDNum, Integer)
            Case A5Method1.墙顶标高_裙墙底标高
                Return upheight
            Case A5Method1.指定裙墙底标高
                Dim level As Element = m_doc.GetElement(elem.LevelId)
                Dim nextLevel As Element = Nothing
                Elevation.GetLowerUpperLevel(m_doc, level, listLevels, Nothing, nextLevel)
                ' If nextLevel is the wall's own level, the function falls back to upheight.
                If nextLevel.Id.IntegerValue = level.Id.IntegerValue Then
                    Return upheight
                End If
                ' The next level's elevation is converted from feet to millimetres and rounded to
                ' Integer.
                Return CType(CDec(nextLevel.Parameter(
                    BuiltInParameter.LEVEL_ELEV).AsDouble()*304.8), Integer)
            Case A5Method1.最高板底标高_裙墙底标高   '最高
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    Return upheight
                End If
                ' The running maximum starts at Integer.MinValue, so any qualifying board value
                ' replaces it.
                Dim maxUDHeight As Double = Integer.MinValue
                Dim grBD As GraphicsBlock = Nothing
                Dim hasBoard As Boolean = True
                For Each elem1 As Element In colCrossFloor
                    Dim BoardUpheight As Double = 0
                    Dim BoardDownheight As Double = 0
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem1, BoardUpheight, BoardDownheight)
                    If IsCross(upheight, downHeight, BoardUpheight, BoardDownheight) Then '20139222添加判断板与墙面相交
                        grBD = GetBoardBottomAreaObj(elem1)
                        If (Not grBD Is Nothing) AndAlso OverlayClass.IsOverGraphy1(grPL, grBD) Then
                            '满足 设置
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem1)
                            Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem1)
                            Dim uh As Double = 0
                            ' The board top is used directly when xs is 1; otherwise it is the
                            ' midpoint plus half of ply/xs.
                            If Math.Abs(xs - 1) < 0.00001 Then '20200117
                                uh = BoardUpheight
                            Else
                                uh = (BoardUpheight + BoardDownheight) / 2 + (ply / xs) / 2
                            End If
                            If uh > maxUDHeight Then
                                maxUDHeight = uh
                            End If
                            hasBoard = False
                        End If
                    End If
                Next
                ' When no board qualified, the wall top is returned.
                If hasBoard = True Then
                    Return upheight
                End If
                Return CType(maxUDHeight, Integer)
            Case Else
                ' Unlisted modes return 0.
                Return 0
        End Select
    End Function

    '---------------------------------------------------------------------------------------
    Private Sub GetRoofMQArea(elem As Element, ByRef area As Double, ByRef formula As String)
        ' Only footprint roofs are measured. Any other element leaves area and formula untouched.
        Dim fp As Autodesk.Revit.DB.FootPrintRoof = TryCast(elem, Autodesk.Revit.DB.FootPrintRoof)
        If Not fp Is Nothing Then
            ' Each profile is a loop of model curves. Their geometry curves are copied into one
            ' CurveArray per loop, so the whole set can be passed to the 3D-to-2D conversion as a
            ' single CurveArrArray.
            Dim profiles As ModelCurveArrArray = fp.GetProfiles()
            If Not profiles Is Nothing AndAlso profiles.Size > 0 Then
                Dim arrar As New CurveArrArray()
                For Each arr As ModelCurveArray In profiles
                    Dim ar As New CurveArray
                    For Each mc As ModelCurve In arr
                        ar.Append(mc.GeometryCurve)
                    Next
                    arrar.Append(ar)
                Next
                ' Transform3DTo2DGraphy1 returns the plan blocks to measure. A null or empty
                ' result leaves the outputs unchanged.
                Dim listGP As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy1(arrar)
                If Not listGP Is Nothing AndAlso listGP.Count > 0 Then
                    Dim areaSingle As Double = 0
                    Dim formulaSingle As String = ""
                    For Each gb As GraphicsBlock In listGP
                        If Not gb Is Nothing Then
                            ' area and formula are ByRef and are added to, not reset. A caller
                            ' that wants a fresh total must pass 0 and an empty string. Each
                            ' block's formula is followed by a semicolon.
                            CalcArea(gb, formulaSingle, areaSingle)
                            area = area + areaSingle
                            formula = formula + formulaSingle + ";"
                        End If
                    Next
                    ' This drops the final character, the trailing semicolon. For example, "a;b;"
                    ' becomes "a;b".
                    If formula.Length > 0 Then
                        formula = formula.Substring(0, (formula.Length - 1))
                    End If
                End If
            End If
        End If
    End Sub

    '-----------------------------------------------------------------
    '函数功能：计算两个几何对象obj1到obj2的距离，若是弧形，则返回弧的半径差
    '函数参数：两个几何对象
    '返回数据：距离值
    '创建时间：20150623
    '-----------------------------------------------------------------
    Private Function GetTowObjDist(obj1 As GraphicsBlock, obj2 As GraphicsBlock) As Double
        ' For two polylines, only the first two points of obj1 and the first point of obj2 are
        ' passed to ComponentMath.GetPtToLine. Both blocks need at least two points in ps.
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim p1 As PointDouble = CType(obj1, PolyLineBlock).ps(0)
                Dim p2 As PointDouble = CType(obj1, PolyLineBlock).ps(1)
                Dim p3 As PointDouble = CType(obj2, PolyLineBlock).ps(0)
                Dim p4 As PointDouble = CType(obj2, PolyLineBlock).ps(1)
                Return ComponentMath.GetPtToLine(p1, p2, p3)
            Else
                ' -1 is returned when obj1 is a polyline but obj2 is not.
                Return -1
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then

            If TypeOf obj2 Is ArcBlock Then
                ' For two arcs, each radius comes from the block's DblMbr through GetRadiusByMbr,
                ' and the absolute difference is returned. For example, radii of 5000 and 4760
                ' give 240.
                Dim d1 As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim d2 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Return Math.Abs(d1 - d2)
            Else
                ' -1 is returned when obj1 is an arc but obj2 is not.
                Return -1
            End If
        End If
        ' An obj1 that is neither a polyline nor an arc gives 0.
        Return 0
    End Function
End Class
