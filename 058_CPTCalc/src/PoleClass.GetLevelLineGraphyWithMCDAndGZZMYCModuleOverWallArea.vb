' Measures how much of a pole's or wall's side faces is covered by neighbouring walls, beams,
' boards, other columns and door or window openings. The per-face area is the length of each
' overlapping plan segment times a height overlap from IsCross. GetGZZMYCModuleOverWallArea loops
' over the location lines derived from the pole's plan projection. For each line it collects
' elevation-tagged segments from walls and related members, groups them with
' OrderLineGraphysByElevation and flattens them for GetOrderObjParamWithoutRepeat. It then adds
' each class's area into its own ByRef total and returns the GML total. GetLevelLineGraphyWithMCD
' turns openings on the searched walls into such segments and appends precomputed wall, girder and
' board segments.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 获取线图元上与门窗洞口重叠的标高线段
    ''' </summary>
    ''' <param name="host">柱</param>
    ''' <param name="hostAreaGraphy">柱投影</param>
    ''' <param name="lineGraphy">线图元</param>
    ''' <param name="poleWallGirderLineParam">算过的柱子上的墙</param>
    ''' <param name="colCrossMCD">墙穿柱上的门窗集合</param>
    ''' <param name="colSubWallId">要搜索的墙的集合</param>
    Private Function GetLevelLineGraphyWithMCD(host As Element, hostAreaGraphy As GraphicsBlock, lineGraphy As GraphicsBlock, poleWallGirderLineParam As List(Of OverObjClass), colCrossMCD As Collection, colSubWallId As Collection) As List(Of LevelLineGraphy)
        ' A missing opening collection gives Nothing, while a missing host projection gives an
        ' empty list, so callers must handle both results.
        If colCrossMCD Is Nothing Then
            Return Nothing
        End If
        Dim resList As New List(Of LevelLineGraphy)
        If hostAreaGraphy Is Nothing Then
            Return resList
        End If
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        ' Only poles and shear walls get their absolute top and bottom heights; for any other
        ' class both stay 0, so the later IsCross test compares against a 0..0 range.
        Dim hostClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, m_doc, strElemType)
        Dim jd As New Judgement
        If jd.IsPole(hostClsName) Then '柱子的板的高度只有一个
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, wallUpHeight, wallDownHeight)
        ElseIf jd.IsWall(hostClsName) Then '剪力墙
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, wallUpHeight, wallDownHeight)
        End If
        ' Each opening is kept only if it has a host, its host wall or the opening itself is in
        ' colSubWallId, and its height range crosses the host's.
        For Each mcd As Element In colCrossMCD
            '依据柱子算墙时，排除带洞口的延伸墙上的门窗编号
            Dim lWall As Integer = 0

            ' Only FamilyInstance and Opening elements can supply a host; any other element type
            ' is skipped.
            Dim subHost As Element = Nothing
            If TypeOf mcd Is FamilyInstance Then
                subHost = DirectCast(mcd, FamilyInstance).Host
            ElseIf TypeOf mcd Is Opening Then
                subHost = DirectCast(mcd, Opening).Host
            End If
            If subHost Is Nothing Then Continue For
            ' colSubWallId is looked up by key, the element id as a string, so it must be filled
            ' with string keys of IntegerValue ids.
            If Not colSubWallId.Contains(CStr(subHost.Id.IntegerValue)) AndAlso Not colSubWallId.Contains(CStr(mcd.Id.IntegerValue)) Then
                Continue For '只关心子墙上的门窗
            End If
            ' The host wall's ply value is halved below to widen the opening's location line into
            ' an area, for example 200 gives 100.
            lWall = CInt(MemoryProperDataClass.GetWallPlyByType(m_doc, subHost))
            Dim mcdUpHeight, mcdDownHeight As Double
            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcd, mcdUpHeight, mcdDownHeight)
            Dim wallUpheight1, wallDownHeight1, wallUpheight2, wallDownHeight2 As Integer
            ' Heights are converted with CInt before the IsCross test, which rounds to the nearest
            ' whole unit, so 2999.6 becomes 3000.
            wallUpheight1 = CInt(wallUpHeight)
            wallDownHeight1 = CInt(wallDownHeight)
            wallUpheight2 = CInt(mcdUpHeight)
            wallDownHeight2 = CInt(mcdDownHeight)
            Dim dLen As Integer = 0
            If IsCross(wallUpheight1,
                    wallDownHeight1,
                    wallUpheight2,
                    wallDownHeight2, dLen) Then
                ' Openings of the strmlc class can yield several location pieces, each carrying
                ' its own heights; every other opening yields a single line and uses its own real
                ' heights.
                Dim mcdClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(mcd, m_doc, strElemType)
                If mcdClsName = strmlc Then
                    Dim mlcPnts As Collection = BaseGraphy.ConstructMLCLocation(m_doc, mcd)
                    For Each mlcPnt As LevelLineGraphy In mlcPnts
                        ' Pieces parallel to the location line being measured are skipped, since
                        ' they cannot cut across it.
                        If IsParallelObj(lineGraphy, mlcPnt.lineGraphy) Then Continue For
                        Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(mlcPnt.lineGraphy, lWall / 2)
                        If areaObj Is Nothing Then Continue For
                        ' OverState stays True until some non-parallel edge of the widened area
                        ' overlaps the host projection; only then is the location line clipped.
                        Dim OverState As Boolean = True '是否未与柱投影重叠
                        If TypeOf areaObj Is PolyLineBlock Then
                            Dim areaPoly As PolyLineBlock = DirectCast(areaObj, PolyLineBlock)
                            Dim overareagraphy As GraphicsBlock = Nothing
                            ' The loop walks the edges as ps(i)-ps(i+1), and at the last index
                            ' closes back to ps(0). With 5 points it builds edges 0-1, 1-2, 2-3
                            ' and 3-0, and ps(4) is never used as an endpoint.
                            For index As Integer = 0 To areaPoly.ps.Length - 2
                                If index < areaPoly.ps.Length - 2 Then
                                    overareagraphy = ConstructGraphy(areaPoly.ps(index), areaPoly.ps(index + 1))
                                Else
                                    overareagraphy = ConstructGraphy(areaPoly.ps(index), areaPoly.ps(0))
                                End If
                                ' Edges parallel to the opening line are ignored, so only the
                                ' edges across the opening's ends decide the overlap.
                                If IsParallelObj(overareagraphy, mlcPnt.lineGraphy) Then Continue For
                                If Not IsOverGraphy(hostAreaGraphy, overareagraphy) Then
                                Else
                                    OverState = False
                                    Exit For
                                End If
                            Next
                        ElseIf TypeOf areaObj Is UnionBlock Then
                            Dim areaUnion As UnionBlock = DirectCast(areaObj, UnionBlock)
                            ' A UnionBlock area is tested member by member, with the same
                            ' parallel-skip and first-overlap exit as the polyline case.
                            For Each areaGraphy As GraphicsBlock In areaUnion.data
                                If IsParallelObj(areaGraphy, mlcPnt.lineGraphy) Then Continue For
                                If Not IsOverGraphy(hostAreaGraphy, areaGraphy) Then
                                Else
                                    OverState = False
                                    Exit For
                                End If
                            Next
                        End If
                        If OverState = False Then
                            Dim objArries As GraphicsBlock() = Nothing
                            ' GetOverObj1Graphy clips the measured location line by the opening's
                            ' area and returns the overlapping pieces in objArries, which stays
                            ' Nothing when there is no overlap.
                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaObj, objArries)
                            If objArries IsNot Nothing Then
                                For Each obj As GraphicsBlock In objArries
                                    ' Each clipped piece keeps the heights of the strmlc piece
                                    ' that produced it, not the whole element's heights.
                                    Dim lg As New LevelLineGraphy With {.lineGraphy = obj, .upheight = mlcPnt.upheight, .downheight = mlcPnt.downheight, .elem = mcd}
                                    resList.Add(lg)
                                Next
                            End If
                        End If
                    Next
                Else 'Not mcdClsName = strmlc Then
                    Dim lintGraphy As GraphicsBlock = Nothing
                    If TypeOf mcd Is Opening Then
                        ' Openings are located with ConstructHoleLocation; doors and windows use
                        ' ConstructDoorWindowLocation.
                        lintGraphy = BaseGraphy.ConstructHoleLocation(m_doc, mcd)
                    Else
                        lintGraphy = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcd)
                    End If
                    ' A location that cannot be built, or one parallel to the measured line,
                    ' contributes nothing.
                    If lintGraphy Is Nothing OrElse IsParallelObj(lineGraphy, lintGraphy) Then Continue For
                    Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(lintGraphy, lWall / 2)
                    If areaObj Is Nothing Then Continue For
                    Dim OverState As Boolean = True
                    If TypeOf areaObj Is PolyLineBlock Then
                        Dim areaPoly As PolyLineBlock = areaObj
                        Dim overareagraphy As GraphicsBlock = Nothing
                        For index As Integer = 0 To areaPoly.ps.Length - 2
                            If index < areaPoly.ps.Length - 2 Then
                                overareagraphy = ConstructGraphy(areaPoly.ps(index), areaPoly.ps(index + 1))
                            Else
                                overareagraphy = ConstructGraphy(areaPoly.ps(index), areaPoly.ps(0))
                            End If
                            If IsParallelObj(overareagraphy, lintGraphy) Then Continue For
                            If Not IsOverGraphy(hostAreaGraphy, overareagraphy) Then
                            Else
                                OverState = False
                                Exit For
                            End If
                        Next
                    ElseIf TypeOf areaObj Is UnionBlock Then
                        Dim areaUnion As UnionBlock = areaObj
                        For Each areaGraphy As GraphicsBlock In areaUnion.data
                            If IsParallelObj(areaGraphy, lintGraphy) Then Continue For
                            If Not IsOverGraphy(hostAreaGraphy, areaGraphy) Then
                            Else
                                OverState = False
                                Exit For
                            End If
                        Next
                    End If
                    If OverState = False Then
                        Dim objArries As GraphicsBlock() = Nothing
                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaObj, objArries)
                        If objArries IsNot Nothing Then
                            For Each item As GraphicsBlock In objArries
                                ' Pieces here carry the opening's real top and bottom heights read
                                ' earlier by GetMCDRealUDHeight.
                                Dim lg As New LevelLineGraphy With {
                            .lineGraphy = item,
                            .upheight = mcdUpHeight,
                            .downheight = mcdDownHeight,
                            .elem = mcd
                           }
                                resList.Add(lg)
                            Next
                        End If
                    End If
                End If 'If mcdClsName = strmlc Then
            End If 'if IsCross(wallUpheight, 
        Next
        ' Precomputed wall, girder and board overlaps are appended after the openings. Entries
        ' that are Nothing or have id 0 are dropped, and the element is resolved from the document
        ' by its id.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            For Each ObjClass As OverObjClass In poleWallGirderLineParam
                If ObjClass Is Nothing OrElse ObjClass.id = 0 Then Continue For
                Dim lg As New LevelLineGraphy With {
                .lineGraphy = ObjClass.obj,
                .upheight = ObjClass.upHeight,
                .downheight = ObjClass.downHeight,
                .elem = m_doc.GetElement(New ElementId(ObjClass.id))
                }
                resList.Add(lg)
            Next
        End If
        Return resList

    End Function
    ''' <summary>
    ''' 获取柱与墙等构件重叠的面积（公共计算工程量）
    ''' </summary>
    ''' <param name="pole">柱</param>
    ''' <param name="poleLg">柱层高信息</param>
    ''' <param name="colCrossYZZ">柱&amp;柱的柱钢筋集合</param>
    ''' <param name="colCrossYZL">柱&amp;柱的梁集合</param>
    ''' <param name="colCrossWall">柱穿过的墙集合</param>
    ''' <param name="colCrossQFG">柱内穿过的墙集合</param>
    ''' <param name="colCrossMCD">柱穿过的门窗集合</param>
    ''' <param name="isQWall">柱是否穿过墙</param>
    ''' <param name="isCalcEdgeOverlay">剪力墙是否算边</param>
    ''' <param name="wallGirderBoardLineParam">墙&amp;梁&amp;墙上板集合</param>
    Private Function GetGZZMYCModuleOverWallArea(pole As Element, poleLg As LevelAreaGraphy, colCrossYZZ As Collection, colCrossYZL As Collection, colCrossWall As Collection, colCrossQFG As Collection, colCrossMCD As Collection, isQWall As Boolean, isCalcEdgeOverlay As Boolean, wallGirderBoardLineParam As List(Of OverObjClass), isUltra As Boolean, ultraCondition As Double, ByRef wallLineParam As List(Of OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef windowSideArea As Double, ByRef MCDArea As Double, ByRef col3DCheckId As Collection, ByRef yzqarea As Double, colCrossYZQ As Collection, ByRef yzbArea As Double, colCrossYZB As Collection, ByRef yzneqArea As Double) As Double
        ' When all six crossing collections are empty, 0 is returned before anything runs, so the
        ' ByRef totals are left untouched; colCrossQFG is not part of this test.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) _
            AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) _
            AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) _
            AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) _
            AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) _
            AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then Return 0
        ' The layer name collections use each name as its own key; they are passed unchanged to
        ' GetOrderObjParamWithoutRepeat for every group.
        Dim colYZZlayer As New Collection
        colYZZlayer.Add(strYZZ, strYZZ, Nothing, Nothing)
        colYZZlayer.Add(strYZZl, strYZZl, Nothing, Nothing)
        colYZZlayer.Add(strYZQ, strYZQ, Nothing, Nothing)
        colYZZlayer.Add(strYZQH, strYZQH, Nothing, Nothing)
        colYZZlayer.Add(strYZB, strYZB, Nothing, Nothing)
        colYZZlayer.Add(strYZNEQ, strYZNEQ, Nothing, Nothing)

        Dim colFLlayer As New Collection
        colFLlayer.Add(strFLmz, strFLmz, Nothing, Nothing)
        colFLlayer.Add(strFLlk, strFLlk, Nothing, Nothing)

        Dim colMCDlayer As New Collection
        colMCDlayer.Add(strm, strm, Nothing, Nothing)
        colMCDlayer.Add(strc, strc, Nothing, Nothing)
        colMCDlayer.Add(strflc, strflc, Nothing, Nothing)
        colMCDlayer.Add(strtc, strtc, Nothing, Nothing)
        colMCDlayer.Add(strpc, strpc, Nothing, Nothing)
        colMCDlayer.Add(strMullion, strMullion, Nothing, Nothing)
        colMCDlayer.Add(strLouverMullion, strLouverMullion, Nothing, Nothing)
        colMCDlayer.Add(strzjm, strzjm, Nothing, Nothing)
        colMCDlayer.Add(strzjc, strzjc, Nothing, Nothing)
        colMCDlayer.Add(strmdk, strmdk, Nothing, Nothing)
        colMCDlayer.Add(strcdk, strcdk, Nothing, Nothing)

        Dim GML As Double = 0
        Dim ctYZZH1, ctYZZH2 As Integer
        ' The pole's storey heights are held as integers so they can be clipped below and fed to
        ' IsCross.
        ctYZZH1 = CInt(poleLg.upheight)
        ctYZZH2 = CInt(poleLg.downheight)

        Dim polylocation As Collection = BaseGraphy.TransAreaobjToLineObj(poleLg.areaGraphy)
        ' For an ultra-short pole, the floor is downHeight plus ultraCondition. If the top is at
        ' or below it, nothing is counted. If only the bottom is, the bottom is raised to it: with
        ' downHeight 0, ultraCondition 500 and a pole spanning 0..3000, the range becomes
        ' 500..3000.
        If isUltra AndAlso ctYZZH1 <= downHeight + ultraCondition Then '过超短柱的墙不用处理
            Return 0
        ElseIf isUltra AndAlso ctYZZH2 <= downHeight + ultraCondition Then '处理穿超短柱柱脚的墙
            ctYZZH2 = CInt(downHeight + ultraCondition)
        End If

        ' wallLineParam is created when the caller passed Nothing, so the wall step always
        ' receives a list.
        If wallLineParam Is Nothing Then wallLineParam = New List(Of OverObjClass)()
        If polylocation Is Nothing OrElse polylocation.Count = 0 Then Return 0 '柱中心线不存在
        ' Each line object derived from the pole's plan projection is measured separately, and
        ' every result adds into the same totals.
        For Each polygraphy As GraphicsBlock In polylocation
            ' The QFG step runs only when the pole passes through a wall.
            If isQWall Then GetGZZOverQFGLineParam(pole, colCrossQFG, polygraphy, wallGirderBoardLineParam)
            Dim wallNodes As List(Of LevelLineGraphy) = GetGZZMYCLevelLineGraphyWithWall(pole, 1, polygraphy, ctYZZH1, ctYZZH2, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossWall, colCrossMCD, isCalcEdgeOverlay, wallLineParam, colCrossYZQ, colCrossYZB)
            Dim newWallList As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(wallNodes)
            ' col collects, keyed by id string, the elements counted into GML on this location
            ' line; it is then passed to the opening step.
            Dim col As New Collection
            If newWallList IsNot Nothing Then
                For Each item In newWallList
                    If item.Count = 0 Then Continue For
                    ' Each node is flattened into four entries: graphic, top height, bottom height
                    ' and element id. resCol is read back in the same order in steps of 4 from
                    ' index 1, so two nodes give entries 1..8 read at i = 1 and i = 5.
                    Dim col2 As New Collection
                    For Each node As LevelLineGraphy In item
                        col2.Add(node.lineGraphy, Nothing, Nothing, Nothing)
                        col2.Add(node.upheight, Nothing, Nothing, Nothing)
                        col2.Add(node.downheight, Nothing, Nothing, Nothing)
                        col2.Add(node.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                    Next
                    Dim resCol As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(polygraphy, colYZZlayer, colFLlayer, colMCDlayer, col2, resCol)
                    If resCol IsNot Nothing AndAlso resCol.Count > 0 Then
                        For i As Integer = 1 To resCol.Count Step 4
                            ' Entries whose element id is 0 have no element to classify and are
                            ' skipped.
                            If resCol(i + 3) = 0 Then Continue For
                            Dim _classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(resCol(i + 3)))), m_doc, strElemType)
                            Dim dlen As Integer = 0
                            If IsCross(ctYZZH1, ctYZZH2, CInt(resCol(i + 1)), CInt(resCol(i + 2)), dlen) Then
                                ' The FLmz, FLlk, YZZa and YZZBZa classes make up the returned
                                ' GML. FLmz and FLlk are skipped entirely when isQWall is set, so
                                ' those are neither counted nor recorded in col3DCheckId.
                                If _classname = strFLmz OrElse _classname = strFLlk OrElse _classname = strYZZa OrElse _classname = strYZZBZa Then
                                    If isQWall AndAlso (_classname = strFLmz OrElse _classname = strFLlk) Then
                                        Continue For
                                    Else
                                        If Not col.Contains(CStr(CInt(resCol(i + 3)))) Then
                                            col.Add(CInt(resCol(i + 3)), CStr(CInt(resCol(i + 3))), Nothing, Nothing)
                                        End If
                                        ' Area is the segment length times the height value from
                                        ' IsCross: a 400 long segment with dlen 3000 adds
                                        ' 1,200,000.
                                        GML += DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                    End If

                                ElseIf _classname = strLouver OrElse _classname = strhole OrElse _classname = strgm OrElse _classname = strgmtransom OrElse _classname = strmlc OrElse _classname = strkd Then
                                    ' Louvers, holes, the strgm, strgmtransom and strmlc classes,
                                    ' and strkd all add into MCDArea.
                                    MCDArea = MCDArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                ElseIf _classname = strYZZ Then
                                    yzzArea = yzzArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                ElseIf _classname = strYZZl Then
                                    yzlArea = yzlArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                ElseIf _classname = strYZQ OrElse _classname = strYZQH Then
                                    yzqarea = yzqarea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                ElseIf _classname = strYZB Then
                                    yzbArea = yzbArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                ElseIf _classname = strYZNEQ Then
                                    yzneqArea = yzneqArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                                End If

                                ' Every element that crosses the pole's height range and is not
                                ' skipped above is recorded once, by id string, in col3DCheckId,
                                ' even when its class adds to no total.
                                If Not col3DCheckId.Contains(resCol(i + 3).ToString) Then
                                    col3DCheckId.Add(resCol(i + 3), resCol(i + 3).ToString, Nothing, Nothing)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' The opening step works on the same location line with the pole's clipped heights,
            ' the crossing openings and the ids gathered in col.
            Dim lineGraphys As List(Of LevelLineGraphy) = GetLevelLineGraphyWithMCD(pole, poleLg.areaGraphy, polygraphy, ctYZZH1, ctYZZH2, colCrossMCD, col)
            Dim newlineGraphyList As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(lineGraphys)
            '根据二次投影生成的洞口
            If newlineGraphyList IsNot Nothing Then
                For Each item In newlineGraphyList
                    If item.Count = 0 Then Continue For
                    Dim col2 As New Collection
                    For Each node As LevelLineGraphy In item
                        col2.Add(node.lineGraphy, Nothing, Nothing, Nothing)
                        col2.Add(node.upheight, Nothing, Nothing, Nothing)
                        col2.Add(node.downheight, Nothing, Nothing, Nothing)
                        col2.Add(node.elem.Id.IntegerValue, Nothing, Nothing, Nothing)
                    Next
                    Dim resCol As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(polygraphy, colYZZlayer, colFLlayer, colMCDlayer, col2, resCol)
                    If resCol IsNot Nothing AndAlso resCol.Count > 0 Then
                        For i As Integer = 1 To resCol.Count Step 4
                            If resCol(i + 3) = 0 Then Continue For
                            Dim dlen As Integer = 0
                            ' Opening segments have no class filter: any one that crosses the
                            ' pole's height range adds to windowSideArea.
                            If IsCross(ctYZZH1, ctYZZH2, CInt(resCol(i + 1)), CInt(resCol(i + 2)), dlen) Then
                                windowSideArea = windowSideArea + DirectCast(resCol(i), GraphicsBlock).CalcLen * dlen
                            End If
                        Next
                    End If
                Next
            End If
        Next
        ' Only the GML total is returned; every other area is passed back through its ByRef
        ' parameter.
        Return GML
    End Function

End Class
