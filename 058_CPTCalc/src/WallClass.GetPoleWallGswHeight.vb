' Works out, for one wall, the vertical heights at points where crossing columns and crossing
' walls meet the wall's outline, and returns their combined value together with a formula string.
' The pole pass runs first: it collects every accepted pole outline in gswArray, and the wall pass
' later uses that array to skip points those outlines already account for. At each point, a
' vertical line is intersected with the merged solid of curEle to get the top and bottom.
' Components found at that point are then sorted into girder, slab, MCD or light-wall overlaps.
' The member fields m_doc, m_app, curEle, upHeight and downHeight are read throughout, and every
' PoleWallGswInfo built goes to ReturnPoleWallGSWFormula at the end.
Imports Autodesk.Revit.DB
Imports System.Data.SqlClient
Imports ElevationLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports ComponentLib
Imports GraphicsMathLib
Imports CptLib
Imports CommonLib
Imports CadLib
Imports LockClass
Imports Func

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Besides the return value, three ByRef results are produced: formula, listCurve, which
    ''' ReturnPoleWallGSWFormula receives, and col3DCheckId. Element ids are added to col3DCheckId
    ''' keyed by their string form, so each id appears once however many points touch it.
    ''' </summary>
    Private Function GetPoleWallGswHeight(ByVal wall As Element, ByVal isContainVerticalGirder As Boolean, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, cutObj As CadLib.GraphicsBlock,
                                           ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, ByVal colCrossQWall As Collection, ByVal colCrossMCD As Collection, ByRef formula As String, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As Double
        GetPoleWallGswHeight = 0.0
        ' With no crossing poles, walls or floors there is nothing to measure, so 0 is returned
        ' and formula is left as the caller passed it.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) Then
            Exit Function
        End If
        Dim wallGraphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        If wallGraphy Is Nothing Then
            Return 0.0
        End If
        Dim wallHeight As Integer = CInt(GetWallHeight(m_doc, curEle))
        ' The solids come from the member element curEle rather than the wall argument. They are
        ' merged into one solid so that a single line intersection gives the height at a point.
        Dim solids As Solid() = GraphicsMathLib.CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return 0.0
        End If
        Dim ss As Solid = GraphicsMathLib.Intersect.GetUnionSolid(solids)
        If ss Is Nothing OrElse ss.Faces.Size = 0 Then
            Return 0.0
        End If
        Dim wallBeginPt As New PointDouble, wallEndPt As New PointDouble, sidePt1 As New PointDouble, sidePt2 As New PointDouble
        ' Item 1 of this collection is treated as the wall's solid-area outline and item 2 as its
        ' side-area outline. Their begin and end points are used later to drop points that sit on
        ' the wall's own ends.
        Dim colSidePt As Collection = GetWallSideObj(wall, False)
        If colSidePt Is Nothing OrElse colSidePt.Count = 0 Then
            Return 0.0
        End If
        Dim solidAreaGraphy As CadLib.GraphicsBlock = colSidePt.Item(1)
        Dim areaGraphy As CadLib.GraphicsBlock = colSidePt.Item(2)
        If solidAreaGraphy IsNot Nothing Then
            solidAreaGraphy.GetBegEndPoint(wallBeginPt, wallEndPt)
        End If
        If areaGraphy IsNot Nothing Then
            areaGraphy.GetBegEndPoint(sidePt1, sidePt2)
        End If
        ' Collection.Add(item, key) uses each localized name as its own key, so two message ids
        ' that return the same text would throw on the duplicate key. These three sets are handed
        ' to test2 when it chooses the relevant component at a point.
        Dim endWallErrorCpt As New Collection
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11712), BaoWenLng.GetMsg(11712))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11732), BaoWenLng.GetMsg(11732))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11744), BaoWenLng.GetMsg(11744))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11722), BaoWenLng.GetMsg(11722))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11688), BaoWenLng.GetMsg(11688))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(11756), BaoWenLng.GetMsg(11756))
        endWallErrorCpt.Add(BaoWenLng.GetMsg(3206), BaoWenLng.GetMsg(3206)) '柱
        endWallErrorCpt.Add(BaoWenLng.GetMsg(6780), BaoWenLng.GetMsg(6780)) '梁
        endWallErrorCpt.Add(BaoWenLng.GetMsg(6788), BaoWenLng.GetMsg(6788)) '次梁
        endWallErrorCpt.Add(BaoWenLng.GetMsg(6798), BaoWenLng.GetMsg(6798)) '圈梁
        Dim b7Cpt As New Collection
        b7Cpt.Add(BaoWenLng.GetMsg(3796), BaoWenLng.GetMsg(3796)) '板
        Dim mcdCpt As New Collection
        mcdCpt.Add(BaoWenLng.GetMsg(6828), BaoWenLng.GetMsg(6828)) '栏板 
        mcdCpt.Add(BaoWenLng.GetMsg(6718), BaoWenLng.GetMsg(6718)) '台面板 
        mcdCpt.Add(BaoWenLng.GetMsg(6876), BaoWenLng.GetMsg(6876)) '门窗套 
        mcdCpt.Add(BaoWenLng.GetMsg(6884), BaoWenLng.GetMsg(6884)) '窗帘盒 
        mcdCpt.Add(BaoWenLng.GetMsg(6840), BaoWenLng.GetMsg(6840)) '窗台面板 
        mcdCpt.Add(BaoWenLng.GetMsg(6724), BaoWenLng.GetMsg(6724)) '挂板

        ' Collects one PoleWallGswInfo per accepted point from both passes; it is the input to the
        ' final formula.
        Dim listCpInfo As New Collection
        ' Grows by one entry for each pole whose outline has positive area. The wall pass reads it
        ' to skip points that already lie on or inside a pole.
        Dim gswArray As CadLib.GraphicsBlock() = Nothing
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each curPole As Element In colCrossPole
                Dim pUhei As Integer = 0
                Dim pDhei As Integer = 0
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curPole, pUhei, pDhei)
                Dim overType As Integer = 0
                ' Poles whose vertical range does not overlap the current upHeight to downHeight
                ' range are skipped.
                If IsCross(upHeight, downHeight, pUhei, pDhei, overType) = False Then
                    Continue For
                End If
                Dim uniBlock As CadLib.GraphicsBlock = Nothing
                ' Skipped when the pole has no plan outline or the outline has zero area. The
                ' outline is cast to UnionBlock below, so its data segments are walked.
                If ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curPole, uniBlock) = False OrElse uniBlock Is Nothing OrElse uniBlock.CalcArea <= 0 Then
                    Continue For
                End If
                If gswArray Is Nothing Then
                    ReDim gswArray(0)
                Else
                    ReDim Preserve gswArray(gswArray.Length)
                End If
                gswArray(gswArray.Length - 1) = uniBlock
                Dim outerPt As PointDouble() = Nothing
                ' Each outline segment is intersected with both wall outlines. The resulting
                ' points are merged into outerPt, with duplicates removed.
                For Each curGraphy As GraphicsBlock In CType(uniBlock, UnionBlock).data

                    Dim m_beg As New PointDouble
                    Dim m_end As New PointDouble
                    curGraphy.GetBegEndPoint(m_beg, m_end)

                    Dim bIsVisibleAtBeg As Boolean = False
                    Dim bIsVisibleAtEnd As Boolean = False

                    ' A probe point is taken 10 units from the segment's ends. When
                    ' LayerObjectClass.IsVisible reports it for the pole outline, an intersection
                    ' that falls exactly on the matching segment end is discarded below.
                    Dim _endPt = ComponentMath.GetExtendPt(m_end, m_beg, 10)
                    If LayerObjectClass.IsVisible(uniBlock, _endPt) Then
                        bIsVisibleAtBeg = True
                    End If

                    Dim _begPt = ComponentMath.GetExtendPt(m_beg, m_end, 10)
                    If LayerObjectClass.IsVisible(uniBlock, _begPt) Then
                        bIsVisibleAtEnd = True
                    End If

                    Dim tmpPt As PointDouble() = Nothing
                    GetTowObjIntersectPt(curGraphy, solidAreaGraphy, tmpPt)
                    If tmpPt IsNot Nothing Then
                        For Each curPt As PointDouble In tmpPt
                            If ComponentMath.IsSamePoint(curPt, m_beg) AndAlso bIsVisibleAtBeg Then
                                Continue For
                            End If
                            If ComponentMath.IsSamePoint(curPt, m_end) AndAlso bIsVisibleAtEnd Then
                                Continue For
                            End If
                            ' Duplicate check is a linear IsSamePoint scan. For example, if both
                            ' the solid and side outlines meet a segment at the same corner, that
                            ' corner is stored once, not twice.
                            If outerPt Is Nothing Then
                                ReDim outerPt(0)
                                outerPt(outerPt.Length - 1) = curPt
                            Else
                                Dim bIsSamePoint As Boolean = False
                                For i As Integer = 0 To outerPt.Length - 1
                                    If ComponentMath.IsSamePoint(outerPt(i), curPt) Then
                                        bIsSamePoint = True
                                        Exit For
                                    End If
                                Next
                                If bIsSamePoint = False Then
                                    ReDim Preserve outerPt(outerPt.Length)
                                    outerPt(outerPt.Length - 1) = curPt
                                End If
                            End If
                        Next
                    End If

                    tmpPt = Nothing
                    GetTowObjIntersectPt(curGraphy, areaGraphy, tmpPt)
                    If tmpPt IsNot Nothing Then
                        For Each curPt As PointDouble In tmpPt
                            If ComponentMath.IsSamePoint(curPt, m_beg) AndAlso bIsVisibleAtBeg Then
                                Continue For
                            End If
                            If ComponentMath.IsSamePoint(curPt, m_end) AndAlso bIsVisibleAtEnd Then
                                Continue For
                            End If
                            If outerPt Is Nothing Then
                                ReDim outerPt(0)
                                outerPt(outerPt.Length - 1) = curPt
                            Else
                                Dim bIsSamePoint As Boolean = False
                                For i As Integer = 0 To outerPt.Length - 1
                                    If ComponentMath.IsSamePoint(outerPt(i), curPt) Then
                                        bIsSamePoint = True
                                        Exit For
                                    End If
                                Next
                                If bIsSamePoint = False Then
                                    ReDim Preserve outerPt(outerPt.Length)
                                    outerPt(outerPt.Length - 1) = curPt
                                End If
                            End If
                        Next
                    End If

                Next
                ' A pole that touches neither wall outline contributes no points.
                If outerPt Is Nothing OrElse outerPt.Length = 0 Then
                    Continue For
                End If
                For i As Integer = 0 To outerPt.Length - 1
                    Dim gc As New PoleWallGswInfo
                    gc.pt = outerPt(i)
                    ' The ray test starts from the pole's own top and bottom. GetGSWUpDownHeight
                    ' then adjusts them to where the line meets the wall solid.
                    Dim tmpUHei As Integer = pUhei
                    Dim tmpDHei As Integer = pDhei
                    ' Plan coordinates are divided by 304.8 to turn millimetres into the feet that
                    ' Revit XYZ uses. The line runs 10 feet above upHeight and 10 feet below
                    ' downHeight, so it passes fully through the solid.
                    Dim xx = gc.pt.X / 304.8
                    Dim yy = gc.pt.Y / 304.8
                    Dim pt1 As New XYZ(xx, yy, upHeight / 304.8 + 10)
                    Dim pt2 As New XYZ(xx, yy, downHeight / 304.8 - 10)
                    Dim testLine = ComponentLib.GeometryClass.CreateLine(pt1, pt2)
                    GetGSWUpDownHeight(ss, testLine, tmpUHei, tmpDHei)
                    ' For example, if the ray leaves tmpUHei at 3000 and tmpDHei at 0, the point's
                    ' height is 3000.
                    gc.height = tmpUHei - tmpDHei
                    ' A point on the wall's own begin, end or side point is dropped when the pole
                    ' outline overlaps the wall outline. The height is computed before this check.
                    If OverlayClass.IsOverGraphy1(uniBlock, wallGraphy) AndAlso (
                        ComponentMath.IsSamePoint(gc.pt, wallBeginPt) OrElse ComponentMath.IsSamePoint(gc.pt, wallEndPt) OrElse
                        ComponentMath.IsSamePoint(gc.pt, sidePt1) OrElse ComponentMath.IsSamePoint(gc.pt, sidePt2)) Then
                        Continue For
                    End If
                    ' This vertical segment from the measured bottom to the measured top is stored
                    ' as the point's curve.
                    Dim pt11 As New XYZ(xx, yy, tmpUHei / 304.8)
                    Dim pt12 As New XYZ(xx, yy, tmpDHei / 304.8)
                    Dim tmpLine = ComponentLib.GeometryClass.CreateLine(pt11, pt12)
                    gc.curve = tmpLine
                    ' The pole pass includes colCrossTwall among the candidate components at the
                    ' point; the wall pass passes Nothing for it.
                    Dim colAreaGraphy As Collection = GetLevelAreaGraphy(wall, curPole, gc.pt, isContainVerticalGirder, 1.0, wallGraphy, colCrossGirder, colCrossFloor, colCrossQWall, colCrossMCD, colCrossTwall)
                    Dim outColAreaGraphy As Collection = OrderAreaGraphysByElevation(colAreaGraphy)
                    If outColAreaGraphy IsNot Nothing AndAlso outColAreaGraphy.Count > 0 Then
                        ' Each elevation group is converted to OverObjClass entries. Entries
                        ' without an element get id 0, and test2 then chooses at most one object
                        ' per group.
                        For Each areaGraphys As Collection In outColAreaGraphy
                            If areaGraphys.Count = 0 Then
                                Continue For
                            End If
                            Dim tmp As New Collection
                            For Each levelGraphy As LevelAreaGraphy In areaGraphys
                                Dim over As New OverObjClass
                                over.obj = levelGraphy.areaGraphy
                                over.upHeight = levelGraphy.upheight
                                over.downHeight = levelGraphy.downheight
                                over.id = If(levelGraphy.elem Is Nothing, 0, levelGraphy.elem.Id.IntegerValue)
                                tmp.Add(over)
                            Next
                            Dim overObj As OverObjClass = Nothing
                            test2(gc.pt, endWallErrorCpt, b7Cpt, mcdCpt, tmp, overObj)
                            If overObj Is Nothing Then
                                Continue For
                            End If
                            Dim overType2 As Integer = 0
                            ' Only a chosen object whose vertical range overlaps the measured top
                            ' and bottom counts. The overlap value IsCross reports through
                            ' overType2 is added to the bucket matching its class name.
                            If IsCross(tmpUHei, tmpDHei, overObj.upHeight, overObj.downHeight, overType2) = False Then
                                Continue For
                            End If
                            ' The class name of the chosen element decides which height bucket
                            ' receives the overlap.
                            Dim cls3D As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, BaoWenLng.GetMsg(4326))
                            '穿过的是贯通构件的内面内边 或 外面外边
                            If cls3D = BaoWenLng.GetMsg(3206) OrElse cls3D = BaoWenLng.GetMsg(6780) OrElse cls3D = BaoWenLng.GetMsg(6788) OrElse cls3D = BaoWenLng.GetMsg(6798) OrElse cls3D = BaoWenLng.GetMsg(6806) Then
                                gc.girderHeight += overType2
                            ElseIf cls3D = BaoWenLng.GetMsg(3796) Then '跨板
                                gc.boardHeight += overType2
                            ElseIf cls3D = BaoWenLng.GetMsg(6828) OrElse cls3D = BaoWenLng.GetMsg(6718) OrElse cls3D = BaoWenLng.GetMsg(6876) OrElse cls3D = BaoWenLng.GetMsg(6884) OrElse cls3D = BaoWenLng.GetMsg(6840) OrElse cls3D = BaoWenLng.GetMsg(6724) Then
                                gc.MCDHeight += overType2
                            End If
                            ' Ids are recorded once, keyed by their string form, so repeated hits
                            ' on the same component do not raise a duplicate-key error.
                            If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        Next
                    End If
                    ' The pole itself is recorded after its point has been processed.
                    If Not col3DCheckId.Contains(curPole.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(curPole.Id.IntegerValue, curPole.Id.IntegerValue.ToString)
                    End If
                    listCpInfo.Add(gc)
                Next
            Next
        End If
        ' The crossing-wall pass mirrors the pole pass. The differences are that points come from
        ' LineArea, points on a pole outline are skipped, and light-wall overlaps are also
        ' counted.
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0 Then
            For Each tWall As Element In colCrossTwall
                Dim pUhei As Double = 0
                Dim pDhei As Double = 0
                ' These heights are Double here. They are assigned to Integer variables below,
                ' which rounds them to the nearest integer (halves go to the even value), so
                ' 2999.5 becomes 3000.
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, tWall, pUhei, pDhei)
                Dim overType As Integer = 0
                If IsCross(upHeight, downHeight, pUhei, pDhei, overType) = False Then
                    Continue For
                End If
                Dim uniBlock As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(tWall)
                If uniBlock Is Nothing OrElse uniBlock.CalcArea <= 0 Then
                    Continue For
                End If

                Dim outerPt As PointDouble() = Nothing
                Dim num As Integer = 0
                Dim pts As Collection = Nothing
                ' LineArea returns the number of intersection points and fills pts with flat
                ' 1-based x,y pairs. One point uses pts(1) and pts(2); two points also use pts(3)
                ' and pts(4). Any other count adds no points.
                num = GraphicsMathLib.ComponentMath.LineArea(solidAreaGraphy, uniBlock, pts)
                If num = 1 Then
                    ReDim outerPt(0)
                    outerPt(0) = New PointDouble(CDbl(pts(1)), CDbl(pts(2)))
                ElseIf num = 2 Then
                    ReDim outerPt(1)
                    outerPt(0) = New PointDouble(CDbl(pts(1)), CDbl(pts(2)))
                    outerPt(1) = New PointDouble(CDbl(pts(3)), CDbl(pts(4)))
                End If
                pts = Nothing
                ' The side outline's points are appended to any points from the solid outline
                ' without a duplicate check. For example, 2 points followed by 1 point gives an
                ' outerPt length of 3.
                num = GraphicsMathLib.ComponentMath.LineArea(areaGraphy, uniBlock, pts)
                If num = 1 Then
                    If outerPt Is Nothing Then
                        ReDim outerPt(0)
                    Else
                        ReDim Preserve outerPt(outerPt.Length)
                    End If
                    outerPt(outerPt.Length - 1) = New PointDouble(CDbl(pts(1)), CDbl(pts(2)))
                ElseIf num = 2 Then
                    If outerPt Is Nothing Then
                        ReDim outerPt(1)
                    Else
                        ' Raising the upper bound to Length + 1 grows the array by two. A length-2
                        ' array becomes length 4, and the last two slots receive the new pair.
                        ReDim Preserve outerPt(outerPt.Length + 1)
                    End If
                    outerPt(outerPt.Length - 2) = New PointDouble(CDbl(pts(1)), CDbl(pts(2)))
                    outerPt(outerPt.Length - 1) = New PointDouble(CDbl(pts(3)), CDbl(pts(4)))
                End If
                If outerPt Is Nothing OrElse outerPt.Length = 0 Then
                    Continue For
                End If
                For i As Integer = 0 To outerPt.Length - 1
                    Dim gc As New PoleWallGswInfo
                    gc.pt = outerPt(i)
                    Dim tmpUHei As Integer = pUhei
                    Dim tmpDHei As Integer = pDhei
                    Dim xx = gc.pt.X / 304.8
                    Dim yy = gc.pt.Y / 304.8
                    Dim pt1 As New XYZ(xx, yy, upHeight / 304.8 + 10)
                    Dim pt2 As New XYZ(xx, yy, downHeight / 304.8 - 10)
                    Dim testLine = ComponentLib.GeometryClass.CreateLine(pt1, pt2)
                    GetGSWUpDownHeight(ss, testLine, tmpUHei, tmpDHei)
                    gc.height = tmpUHei - tmpDHei
                    If OverlayClass.IsOverGraphy1(uniBlock, wallGraphy) AndAlso (
                        ComponentMath.IsSamePoint(gc.pt, sidePt1) OrElse ComponentMath.IsSamePoint(gc.pt, sidePt2) OrElse
                        ComponentMath.IsSamePoint(gc.pt, wallBeginPt) OrElse ComponentMath.IsSamePoint(gc.pt, wallEndPt)) Then
                        Continue For
                    End If
                    ' If the point is inside or on any recorded pole outline, the loop exits early
                    ' with ti below gswArray.Length. That point has already been measured in the
                    ' pole pass, so it is skipped here.
                    If gswArray IsNot Nothing Then
                        Dim ti As Integer = 0
                        For ti = 0 To gswArray.Length - 1
                            If LayerObjectClass.IsVisible(gswArray(ti), outerPt(i)) = True OrElse OverlayClass.IsOnObjPath(gswArray(ti), outerPt(i)) = True Then
                                Exit For
                            End If
                        Next
                        If ti < gswArray.Length Then '已经统计过的内边
                            Continue For
                        End If
                    End If
                    Dim pt11 As New XYZ(xx, yy, tmpUHei / 304.8)
                    Dim pt12 As New XYZ(xx, yy, tmpDHei / 304.8)
                    Dim tmpLine = ComponentLib.GeometryClass.CreateLine(pt11, pt12)
                    gc.curve = tmpLine
                    ' Nothing is passed where the pole pass supplied colCrossTwall.
                    Dim colAreaGraphy As Collection = GetLevelAreaGraphy(wall, tWall, gc.pt, isContainVerticalGirder, 1.0, wallGraphy, colCrossGirder, colCrossFloor, colCrossQWall, colCrossMCD, Nothing)
                    Dim outColAreaGraphy As Collection = OrderAreaGraphysByElevation(colAreaGraphy)
                    If outColAreaGraphy IsNot Nothing AndAlso outColAreaGraphy.Count > 0 Then
                        For Each areaGraphys As Collection In outColAreaGraphy
                            If areaGraphys.Count = 0 Then
                                Continue For
                            End If
                            Dim tmp As New Collection
                            For Each levelGraphy As LevelAreaGraphy In areaGraphys
                                Dim over As New OverObjClass
                                over.obj = levelGraphy.areaGraphy
                                over.upHeight = levelGraphy.upheight
                                over.downHeight = levelGraphy.downheight
                                over.id = If(levelGraphy.elem Is Nothing, 0, levelGraphy.elem.Id.IntegerValue)
                                tmp.Add(over)
                            Next
                            Dim overObj As OverObjClass = Nothing
                            test2(gc.pt, endWallErrorCpt, b7Cpt, mcdCpt, tmp, overObj)
                            If overObj Is Nothing Then
                                Continue For
                            End If
                            Dim overType2 As Integer = 0
                            If IsCross(tmpUHei, tmpDHei, overObj.upHeight, overObj.downHeight, overType2) = False Then
                                Continue For
                            End If
                            Dim cls3D As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, BaoWenLng.GetMsg(4326))
                            If cls3D = BaoWenLng.GetMsg(3206) OrElse cls3D = BaoWenLng.GetMsg(6780) OrElse cls3D = BaoWenLng.GetMsg(6788) OrElse cls3D = BaoWenLng.GetMsg(6798) OrElse cls3D = BaoWenLng.GetMsg(6806) Then
                                gc.girderHeight += overType2
                            ElseIf cls3D = BaoWenLng.GetMsg(3796) Then '跨板
                                gc.boardHeight += overType2
                            ElseIf cls3D = BaoWenLng.GetMsg(6828) OrElse cls3D = BaoWenLng.GetMsg(6718) OrElse cls3D = BaoWenLng.GetMsg(6876) OrElse cls3D = BaoWenLng.GetMsg(6884) OrElse cls3D = BaoWenLng.GetMsg(6840) OrElse cls3D = BaoWenLng.GetMsg(6724) Then
                                gc.MCDHeight += overType2
                            ElseIf cls3D = BaoWenLng.GetMsg(4468) OrElse cls3D = BaoWenLng.GetMsg(4478) Then '轻质墙
                                gc.tWallHeight += overType2
                            End If
                            If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        Next
                    End If
                    ' In this pass the point is added before the wall id is recorded, which is the
                    ' reverse of the pole pass.
                    listCpInfo.Add(gc)
                    If Not col3DCheckId.Contains(tWall.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(tWall.Id.IntegerValue, tWall.Id.IntegerValue.ToString)
                    End If
                Next
            Next
        End If

        ' The function's own return variable is reset and passed to ReturnPoleWallGSWFormula. That
        ' call also builds the formula text and receives listCurve, and the function returns
        ' whatever value the variable holds after the call.
        GetPoleWallGswHeight = 0.0
        formula = ReturnPoleWallGSWFormula(listCpInfo, GetPoleWallGswHeight, listCurve)
    End Function

End Class
