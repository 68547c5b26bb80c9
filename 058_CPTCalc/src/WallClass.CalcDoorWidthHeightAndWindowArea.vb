' Measures how doors, windows, bay windows and other openings cut into a wall and turns those
' measurements into deductible areas and formula text. CalcDoorWidthHeight goes through the
' candidate elements and keeps each one that lies parallel to the wall and overlaps its height
' band. For each, it appends widths, heights or precomputed areas to arrays the caller owns, adds
' to running totals and builds formula strings. CalcDoorWindowArea later reads those same arrays,
' drops entries at or below a size threshold, and returns the summed area plus edge lengths times
' wallPly. Both methods also read class fields (m_doc, upheight, downHeight, CadObj, CurGraphy,
' curEle) rather than taking them as parameters.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib.CalCeilingClass
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitDBOClass
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports RevitGeometryLib.CalMass
Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9
Imports ElevationLib.PubModule
Imports RevitLib
Imports CPTCalc.WallClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' The ByRef arrays and totals are accumulated, not reset, so the caller decides whether they
    ''' start empty. Paired arrays (widths with heights, yx values with their Len arrays) must
    ''' arrive in the same state, both Nothing or both the same length. Otherwise the grow-and-write
    ''' steps below go out of step.
    ''' </summary>
    Private Sub CalcDoorWidthHeight(colCrossMCD As Collection, wall As Element, ByRef widthDoors As Double(), ByRef heightDoors As Double(), ByRef widthWindows As Double(),
                                    ByRef heightWindows As Double(), ByRef widthHoles As Double(), ByRef heightHoles As Double(), ByRef Area As Double, ByRef mlcformula As String,
                                    ByRef yxDoors As Double(), ByRef yxWindows As Double(), ByRef yxHoles As Double(), ByRef col3DCheckId As Collection, ByRef yxDoorsLen As Double(),
                                    ByRef yxWindowsLen As Double(), ByRef yxHolesLen As Double(), ByRef windowArea As Double,
                                    ByRef doorArea As Double, ByRef winFormula As String)
        ' With no candidates, every ByRef output is returned exactly as the caller passed it.
        If IsNothing(colCrossMCD) OrElse colCrossMCD.Count = 0 Then
            Exit Sub
        End If
        Dim resGraphy As GraphicsBlock = Nothing
        Dim resEle As Element = Nothing
        '获得墙本身的几何
        Dim wallGraphy = GetComponentLineGraphy(m_doc, m_app, wall)
        ' These locals collect bay-window pieces across all loop iterations. The formulas built
        ' later read their whole contents, while only the entries added for the current element
        ' are added to Area.
        Dim winWidths As Double() = Nothing
        Dim winHeigths As Double() = Nothing
        Dim BayWinWidths As Double() = Nothing
        Dim BayWinHeights As Double() = Nothing
        ' Collection indexing is 1-based, so the loop runs from 1 to Count.
        For i = 1 To colCrossMCD.Count
            Dim HostEle As Element = Nothing
            ' Family instances and openings count only when they report a host. Walls are accepted
            ' without one. Any other element type gets no host and is skipped.
            If TypeOf colCrossMCD.Item(i) Is FamilyInstance Then
                HostEle = CType(colCrossMCD.Item(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD.Item(i) Is Opening Then
                HostEle = CType(colCrossMCD.Item(i), Opening).Host
            End If
            ' The host is only checked for being non-null. It is not compared with the wall
            ' argument.
            If Not IsNothing(HostEle) OrElse TypeOf colCrossMCD.Item(i) Is Wall Then
                ' Each accepted kind gets its own outline builder: location geometry for walls, a
                ' hole outline for openings, and a door/window outline for family instances.
                If TypeOf colCrossMCD.Item(i) Is Wall Then
                    resGraphy = GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(i))
                ElseIf TypeOf colCrossMCD.Item(i) Is Opening Then
                    resGraphy = ConstructHoleLocation(m_doc, colCrossMCD.Item(i))
                Else
                    resGraphy = ConstructDoorWindowLocation(m_doc, colCrossMCD.Item(i))
                End If
                If Not IsNothing(resGraphy) Then
                    resEle = colCrossMCD.Item(i)
                    Dim crossGraphy As GraphicsBlock = Nothing
                    Dim depth As Double = 0
                    ' Only outlines parallel to the wall are measured. GetCrossPartObj then
                    ' returns the stretch they share with the wall line, or Nothing when they do
                    ' not overlap.
                    If IsParallelObj(resGraphy, wallGraphy) Then
                        crossGraphy = GetCrossPartObj(resGraphy, wallGraphy)
                        If Not IsNothing(crossGraphy) Then
                            Dim up As Integer = 0
                            Dim down As Integer = 0
                            ' Fills up and down with the element's vertical range. IsCross
                            ' compares this range with the upheight/downHeight fields, and
                            ' crossLen receives the overlapping height that is used below as each
                            ' opening's height.
                            GetMCDRealUDHeight(m_doc, resEle, up, down)
                            Dim width As Double = 0
                            Dim crossLen As Integer = 0
                            '获得门窗的宽高计算模板用  2015-01-26
                            Dim windowWidth As Integer = 0
                            Dim windowHeight As Double = 0
                            '计算major裁剪
                            If IsCross(upheight, downHeight, up, down, crossLen) Then
                                windowWidth = 0
                                windowHeight = 0
                                GetMCDWH(m_doc, resEle, windowWidth, windowHeight)
                                width = crossGraphy.CalcLen()
                                ' depth is the area of the overlapped rectangle, not a thickness.
                                ' For example, a 900 wide overlap and a crossLen of 2100 give
                                ' 1,890,000.
                                depth = width * crossLen
                                ' The type string read from the element picks the branch below.
                                ' Anything that matches none of the four compared values falls
                                ' through to the final hole branch.
                                Dim winTypeStr As String = GetProperValue(resEle, m_doc, ol99ukmDA(4326))
                                Dim widthTmp As Double = 0D
                                Dim heightTmp As Double = 0D
                                Dim isWallCross As Boolean
                                ' MCDisRect returns whether the element counts as a plain
                                ' rectangular cut in this wall. widthTmp is then used as an area
                                ' (added straight to totals) and heightTmp as a length that
                                ' CalcDoorWindowArea later multiplies by wallPly.
                                isWallCross = MCDisRect(resEle, wall, widthTmp, heightTmp, Nothing)
                                ' The element id is recorded once, keyed by its string form. The
                                ' Contains check matters because adding a duplicate key to a VB
                                ' Collection throws.
                                If Not col3DCheckId.Contains(resEle.Id.IntegerValue.ToString()) Then
                                    col3DCheckId.Add(resEle.Id.IntegerValue, resEle.Id.IntegerValue.ToString())
                                End If
                                If winTypeStr = ol99ukmDA(6828) Then
                                    If isWallCross Then
                                        '门
                                        If IsNothing(widthDoors) Then
                                            ReDim widthDoors(0)
                                            ReDim heightDoors(0)
                                        Else
                                            ' ReDim Preserve to the current Length grows each
                                            ' array by exactly one slot, so Length - 1 is always
                                            ' the new entry. Both arrays of a pair grow together
                                            ' to keep their indexes aligned.
                                            ReDim Preserve widthDoors(widthDoors.Length)
                                            ReDim Preserve heightDoors(heightDoors.Length)
                                        End If
                                        ' Rectangular doors store the overlap width and height
                                        ' separately. Their area goes into both doorArea and the
                                        ' overall Area.
                                        widthDoors(widthDoors.Length - 1) = width
                                        heightDoors(heightDoors.Length - 1) = crossLen
                                        doorArea += depth
                                        Area += depth
                                    Else
                                        If IsNothing(yxDoors) Then
                                            ReDim yxDoors(0)
                                            ReDim yxDoorsLen(0)
                                        Else
                                            ReDim Preserve yxDoors(yxDoors.Length)
                                            ReDim Preserve yxDoorsLen(yxDoorsLen.Length)
                                        End If
                                        ' Non-rectangular doors store MCDisRect's area and length
                                        ' instead of a width and height. Their area is added to
                                        ' the totals directly.
                                        yxDoors(yxDoors.Length - 1) = widthTmp
                                        yxDoorsLen(yxDoorsLen.Length - 1) = heightTmp
                                        doorArea += widthTmp
                                        Area += widthTmp
                                    End If
                                ElseIf winTypeStr = ol99ukmDA(6718) Then
                                    '窗
                                    If isWallCross Then
                                        '利用上面获取的宽高数据进行计算
                                        If IsNothing(widthWindows) Then
                                            ReDim widthWindows(0)
                                            ReDim heightWindows(0)
                                        Else
                                            ReDim Preserve widthWindows(widthWindows.Length)
                                            ReDim Preserve heightWindows(heightWindows.Length)
                                        End If
                                        widthWindows(widthWindows.Length - 1) = width
                                        heightWindows(heightWindows.Length - 1) = crossLen
                                        windowArea += depth
                                        Area += depth
                                    Else
                                        '计算所有窗
                                        If IsNothing(yxWindows) Then
                                            ReDim yxWindows(0)
                                            ReDim yxWindowsLen(0)
                                        Else
                                            ReDim Preserve yxWindows(yxWindows.Length)
                                            ReDim Preserve yxWindowsLen(yxWindowsLen.Length)
                                        End If
                                        yxWindows(yxWindows.Length - 1) = widthTmp
                                        yxWindowsLen(yxWindowsLen.Length - 1) = heightTmp
                                        windowArea += widthTmp
                                        Area += widthTmp
                                    End If
                                ElseIf winTypeStr = ol99ukmDA(6876) Then
                                    '飘窗
                                    '   2015-01-26  获取阳台宽高
                                    Dim BalWidth As Double = 0
                                    Dim BalHeight As Double = 0
                                    Dim Bal3DDepth As Double = 0
                                    Dim Bal3DHeight As Double = 0
                                    Dim crossBay1 As GraphicsBlock = Nothing
                                    ' Returns the outline for the bay window's main opening and,
                                    ' through crossBay1, a second outline, together with two pairs
                                    ' of range values that are each passed to IsCross below.
                                    Dim crossBay0 As GraphicsBlock = GetBayWindowsHoleGarphy(colCrossMCD.Item(i), BalWidth, BalHeight, Bal3DDepth, Bal3DHeight, crossBay1)
                                    Dim Bal3DCrossLen As Double = 0
                                    If IsCross(upheight, downHeight, BalWidth, BalHeight, Bal3DCrossLen) AndAlso
                                    Not IsNothing(crossBay0) Then                     '对当前的“飘窗”的洞口进行计算  2015-01-26   查找所有洞口的墙面  修改
                                        Dim resGraphysBay As GraphicsBlock() = Nothing
                                        ' Splits the opening outline into the pieces that overlap
                                        ' CurGraphy. Each piece becomes one width entry whose
                                        ' height is the shared Bal3DCrossLen.
                                        GetOverObj1Graphy(CadObj, CurGraphy, crossBay0, resGraphysBay)
                                        If Not IsNothing(resGraphysBay) Then
                                            Dim iWidthBay As Double
                                            Dim resGraphysBay0 As GraphicsBlock()
                                            ' winStart marks where this element's pieces begin, so
                                            ' the area loop adds only them. bayStart does the same
                                            ' for BayWinWidths.
                                            Dim winStart As Integer = If(IsNothing(winWidths), 0, winWidths.Length)
                                            For Each resGraphy0 In resGraphysBay
                                                iWidthBay = resGraphy0.CalcLen()
                                                If IsNothing(winWidths) Then
                                                    ReDim winWidths(0)
                                                    ReDim winHeigths(0)
                                                Else
                                                    ReDim Preserve winWidths(winWidths.Length)
                                                    ReDim Preserve winHeigths(winHeigths.Length)
                                                End If
                                                winWidths(winWidths.Length - 1) = iWidthBay
                                                winHeigths(winHeigths.Length - 1) = Bal3DCrossLen
                                            Next
                                            Dim Bal3DWindowDepth As Double = 0
                                            ' The area and formula work is nested here, so if this
                                            ' second range check or its overlap fails, the pieces
                                            ' just stored in winWidths add nothing to Area. A
                                            ' later bay window would also start after them.
                                            If IsCross(upheight, downHeight, Bal3DDepth, Bal3DHeight, Bal3DWindowDepth) AndAlso Not IsNothing(crossBay1) Then
                                                resGraphysBay0 = Nothing
                                                GetOverObj1Graphy(CadObj, CurGraphy, crossBay1, resGraphysBay0)
                                                If Not IsNothing(resGraphysBay0) Then
                                                    Dim bayStart As Integer = If(IsNothing(BayWinWidths), 0, BayWinWidths.Length)
                                                    For Each res0 In resGraphysBay0
                                                        Dim iWidthWindow = res0.CalcLen()
                                                        If IsNothing(BayWinWidths) Then
                                                            ReDim BayWinWidths(0)
                                                            ReDim BayWinHeights(0)
                                                        Else
                                                            ReDim Preserve BayWinWidths(BayWinWidths.Length)
                                                            ReDim Preserve BayWinHeights(BayWinHeights.Length)
                                                        End If
                                                        BayWinWidths(BayWinWidths.Length - 1) = iWidthWindow
                                                        BayWinHeights(BayWinHeights.Length - 1) = Bal3DWindowDepth
                                                    Next
                                                    If Not IsNothing(winHeigths) AndAlso Not IsNothing(winWidths) Then
                                                        Dim bayformula As String = ReturnFormula(winWidths, winHeigths)
                                                        '利用上面获取的宽高数据进行计算
                                                        For k = winStart To winWidths.Length - 1
                                                            Area += winWidths(k) * winHeigths(k)
                                                        Next
                                                        ' ReturnFormula output ends with one separator
                                                        ' character, and this drops it. Empty or Nothing
                                                        ' results are left as they are.
                                                        If Not IsNothing(bayformula) AndAlso bayformula.Length > 0 Then
                                                            bayformula = bayformula.Substring(0, bayformula.Length - 1)
                                                        End If
                                                        ' winFormula is replaced, not appended, at this
                                                        ' point. So after the loop it reflects only the last
                                                        ' bay window that reached here, while each formula
                                                        ' covers every entry accumulated so far.
                                                        winFormula = ol99ukmDA(35736) & bayformula
                                                    End If
                                                    If Not IsNothing(BayWinHeights) AndAlso Not IsNothing(BayWinWidths) Then
                                                        Dim bayformula As String = ReturnFormula(BayWinWidths, BayWinHeights)
                                                        '利用上面获取的宽高数据进行计算
                                                        For k = bayStart To BayWinWidths.Length - 1
                                                            Area += BayWinWidths(k) * BayWinHeights(k)
                                                        Next
                                                        If Not IsNothing(bayformula) AndAlso bayformula.Length > 0 Then
                                                            bayformula = bayformula.Substring(0, bayformula.Length - 1)
                                                        End If
                                                        winFormula &= ol99ukmDA(35752) & bayformula
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf winTypeStr = ol99ukmDA(6840) Then
                                    '   2015-01-26   如果类型为空
                                    mlcformula &= CTDbl(widthTmp / 1000 / 1000) & ol99ukmDA(4908)
                                    ' In this branch widthTmp is treated as an area. The formula
                                    ' gets it divided by 1000 twice (1,500,000 becomes 1.5),
                                    ' followed by a separator, while Area gets the unscaled value.
                                    Area += widthTmp
                                Else
                                    '洞
                                    If isWallCross Then
                                        If IsNothing(widthHoles) Then
                                            ReDim widthHoles(0)
                                            ReDim heightHoles(0)
                                        Else
                                            ReDim Preserve widthHoles(widthHoles.Length)
                                            ReDim Preserve heightHoles(heightHoles.Length)
                                        End If
                                        widthHoles(widthHoles.Length - 1) = width
                                        heightHoles(heightHoles.Length - 1) = crossLen
                                        ' Hole areas go into windowArea only. Area is not changed
                                        ' for holes in either branch.
                                        windowArea += width * crossLen
                                    Else
                                        If IsNothing(yxHoles) Then
                                            ReDim yxHoles(0)
                                            ReDim yxHolesLen(0)
                                        Else
                                            ReDim Preserve yxHoles(yxHoles.Length)
                                            ReDim Preserve yxHolesLen(yxHolesLen.Length)
                                        End If
                                        yxHoles(yxHoles.Length - 1) = widthTmp
                                        yxHolesLen(yxHolesLen.Length - 1) = heightTmp
                                        windowArea += widthTmp
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Removes the final character of mlcformula, but only when the text ends with the
        ' separator added in the branch above.
        If Not IsNothing(mlcformula) AndAlso mlcformula.Length > 0 AndAlso mlcformula.EndsWith(ol99ukmDA(4908)) Then
            mlcformula = mlcformula.Substring(0, mlcformula.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Consumes the arrays filled by CalcDoorWidthHeight. condition is a minimum area, and only
    ''' entries strictly larger count. area returns doors plus windows plus holes, and sashArea
    ''' returns the edge lengths of the counted openings times wallPly.
    ''' </summary>
    Private Sub CalcDoorWindowArea(widthDoors As Double(), heightDoors As Double(), widthWindows As Double(), heightWindows As Double(), widthHoles As Double(),
                                   heightHoles As Double(), yxDoors As Double(), yxWindows As Double(), yxHoles As Double(),
                                   yxDoorsLen As Double(), yxWindowsLen As Double(), yxHolesLen As Double(),
                                   condition As Double, ByRef area As Double, ByRef sashArea As Double)
        Dim DoorArea As Double = 0
        ' Both ByRef outputs are reset here, so any value the caller passed in is discarded rather
        ' than added to.
        area = 0
        sashArea = 0
        ' 开洞和门窗
        Dim wallPly As Double = GetWallPlyByType(m_doc, curEle)
        Dim WindowArea As Double
        Dim HoleArea As Double
        If IsNothing(widthDoors) = False Then
            For i = 0 To widthDoors.Length - 1
                ' heightDoors is indexed in step with widthDoors, so it must be at least as long.
                If (widthDoors(i) * heightDoors(i)) > condition Then
                    DoorArea += CTDbl(widthDoors(i) * heightDoors(i))
                    ' Doors count only three edges, the width once and the height twice. For
                    ' example, 900 by 2100 with wallPly 200 gives (900 + 4200) * 200 = 1,020,000.
                    sashArea += CTDbl(((widthDoors(i) + (2 * heightDoors(i))) * wallPly))
                End If
            Next
        Else
            DoorArea += 0
            sashArea += 0
        End If
        WindowArea = 0
        If IsNothing(widthWindows) = False Then
            ' 窗(飘窗算在窗内)
            If Not IsNothing(widthWindows) Then
                For i = 0 To widthWindows.Length - 1        'Widths/widthWindows  heightWindows
                    If (widthWindows(i) * heightWindows(i)) > condition Then
                        WindowArea += CTDbl(widthWindows(i) * heightWindows(i))
                        ' Windows count all four edges. For example, 1500 by 1200 with wallPly 200
                        ' gives (3000 + 2400) * 200 = 1,080,000.
                        sashArea += CTDbl((widthWindows(i) * 2 + (heightWindows(i) * 2)) * wallPly)
                    End If
                Next
            End If
        Else
            WindowArea += 0
            sashArea += 0
        End If
        HoleArea = 0
        ' 开洞
        If Not IsNothing(widthHoles) AndAlso widthHoles.Length > 0 Then
            For i = 0 To widthHoles.Length - 1
                If widthHoles(i) * heightHoles(i) > condition Then
                    HoleArea += CTDbl(widthHoles(i) * heightHoles(i))
                    ' Holes also count all four edges, the same as windows.
                    sashArea += CTDbl((widthHoles(i) * 2 + heightHoles(i) * 2) * wallPly)
                End If
            Next
        End If
        ' 递归面积 2015-01-22
        ' 门
        If Not IsNothing(yxDoors) AndAlso yxDoors.Length <> 0 Then
            For i = 0 To yxDoors.Length - 1
                ' yx entries already hold areas, so each one is compared with condition directly
                ' without multiplying.
                If yxDoors(i) > condition Then
                    DoorArea += yxDoors(i)
                    ' The stored length is multiplied by wallPly unchanged, with no per-edge
                    ' doubling. The matching Len array must be at least as long as the value
                    ' array.
                    sashArea += yxDoorsLen(i) * wallPly
                End If
            Next
        End If
        '窗
        If Not IsNothing(yxWindows) AndAlso yxWindows.Length <> 0 Then
            For i = 0 To yxWindows.Length - 1
                If yxWindows(i) > condition Then
                    WindowArea += yxWindows(i)
                    sashArea += yxWindowsLen(i) * wallPly
                End If
            Next
        End If
        '洞
        If Not IsNothing(yxHoles) AndAlso yxHoles.Length <> 0 Then
            For i = 0 To yxHoles.Length - 1
                If yxHoles(i) > condition Then
                    HoleArea += yxHoles(i)
                    sashArea += yxHolesLen(i) * wallPly
                End If
            Next
        End If

        ' Only the three category sums make up area. sashArea was already accumulated entry by
        ' entry above.
        area = DoorArea + WindowArea + HoleArea
    End Sub
End Class
