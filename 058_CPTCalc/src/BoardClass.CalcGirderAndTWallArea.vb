' Works out how much of the current board element curEle, outlined by CurGraphy, is covered by
' crossing walls, columns, girders, LJY elements, slab edges and the prepared JSJ and DG pieces,
' and returns one area total per kind through ByRef parameters. Walls, columns and girders are
' filtered by height against the board's bounding-box span and then clipped against CurGraphy,
' while LJY and slab-edge outlines are added whole once they overlap it. Walls are also indexed in
' a quadtree so that each girder can look up the walls it meets. GetOverObjWithoutRepeat then
' resolves the gathered OverObjClass pieces against the board, and the pieces it returns are
' summed by component class name. GirderAndTWallObjParam and col3DCheckId collect pieces and
' element ids for the caller.
Imports CptLib
Imports GraphicsMathLib.OverlayClass
Imports Autodesk.Revit.DB
Imports CommonLib
Imports ElevationLib
Imports CadLib
Imports GraphicsMathLib
Imports ComponentProper
Imports LockClass
Imports ComponentLib
Imports CadLib.CadCore
Imports ComponentLib.ComponentProperty
Imports GraphicsMathLib.DispaseObjClass

Partial Public Class BoardClass
    Inherits BaseGraphy

    '视图板面积计算
    Public Sub CalcGirderAndTWallArea(ByVal colCrossGirder As Collection, ByVal colCrossTWall As Collection, ByVal colCrossLJY As Collection, ByVal colCrossSlabEdge As Collection, ByVal colJSJParam As Collection, ByVal colDGParam As Collection, _
                                      ByVal isDedGirder As Boolean, ByVal objPoleParam As Collection, ByVal xs As Double, ByVal colEndCrossGirder As Collection, ByRef GirderArea As Double, ByRef TWallArea As Double, ByRef LJYArea As Double, ByRef SlabEdgeArea As Double, _
                                      ByRef JSJArea As Double, ByRef DGArea As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)

        '算量组件信息
        GirderArea = 0
        ' All six totals are zeroed first, so a caller gets 0 for every kind when the early exit
        ' below is taken or when no piece survives.
        TWallArea = 0
        LJYArea = 0
        JSJArea = 0
        DGArea = 0
        SlabEdgeArea = 0

        ' When every list of crossing elements and prepared pieces is empty or Nothing, nothing
        ' can overlap the board, so the method returns with zero totals; objPoleParam alone does
        ' not keep it running.
        If (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) And (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            If (colCrossLJY Is Nothing OrElse colCrossLJY.Count = 0) AndAlso (colJSJParam Is Nothing OrElse colJSJParam.Count = 0) AndAlso (colDGParam Is Nothing OrElse colDGParam.Count = 0) AndAlso (colCrossSlabEdge Is Nothing OrElse colCrossSlabEdge.Count = 0) Then
                Exit Sub
            End If
        End If

        ' The collection is created on demand so callers may pass Nothing; pieces are appended, so
        ' a collection passed in keeps its existing items.
        If GirderAndTWallObjParam Is Nothing Then
            GirderAndTWallObjParam = New Collection
        End If


        ' Each key is the same MerLangCR.GetString result as its value, and Collection.Add throws
        ' on a duplicate key. These three collections are only passed on to
        ' GetOverObjWithoutRepeat.
        Dim colGirderBlgParam As New Collection
        colGirderBlgParam.Add(MerLangCR.GetString(11712), MerLangCR.GetString(11712))
        colGirderBlgParam.Add(MerLangCR.GetString(11722), MerLangCR.GetString(11722))
        colGirderBlgParam.Add(MerLangCR.GetString(11732), MerLangCR.GetString(11732))
        colGirderBlgParam.Add(MerLangCR.GetString(11744), MerLangCR.GetString(11744))
        colGirderBlgParam.Add(MerLangCR.GetString(11688), MerLangCR.GetString(11688))
        colGirderBlgParam.Add(MerLangCR.GetString(11756), MerLangCR.GetString(11756))
        colGirderBlgParam.Add(MerLangCR.GetString(6850), MerLangCR.GetString(6850))
        colGirderBlgParam.Add(MerLangCR.GetString(3334), MerLangCR.GetString(3334))
        colGirderBlgParam.Add(MerLangCR.GetString(6860), MerLangCR.GetString(6860))
        colGirderBlgParam.Add(MerLangCR.GetString(6868), MerLangCR.GetString(6868))
        colGirderBlgParam.Add(MerLangCR.GetString(2254), MerLangCR.GetString(2254))

        ' colWallBlg1 holds the two class names that the final loop adds to TWallArea.
        Dim colWallBlg1 As New Collection


        colWallBlg1.Add(MerLangCR.GetString(4468), MerLangCR.GetString(4468))
        colWallBlg1.Add(MerLangCR.GetString(4478), MerLangCR.GetString(4478))

        ' colWallBlg2 holds five names, four of which the final loop adds to GirderArea.
        Dim colWallBlg2 As New Collection

        colWallBlg2.Add(MerLangCR.GetString(3206), MerLangCR.GetString(3206))
        colWallBlg2.Add(MerLangCR.GetString(6780), MerLangCR.GetString(6780))
        colWallBlg2.Add(MerLangCR.GetString(6788), MerLangCR.GetString(6788))
        colWallBlg2.Add(MerLangCR.GetString(6798), MerLangCR.GetString(6798))
        colWallBlg2.Add(MerLangCR.GetString(6806), MerLangCR.GetString(6806))

        ' The bounding box is taken in the owner view of curEle. Revit reports coordinates in
        ' feet, so multiplying by 304.8 gives millimetres, e.g. a Z of 10 ft becomes 3048. The
        ' high and low values form the board span used by every height test below.
        Dim curEleBox = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        Dim highHeight = curEleBox.Max.Z * 304.8
        Dim lowHeight = curEleBox.Min.Z * 304.8

        '由于池子板有可能没有和道板进行连接，这样道板的范围并不能完全包围池池子等构件板,因此用当前处理池子板的上下标高值来判断其与道板相交
        Dim ovObj As New OverObjClass
        ' The board itself, as an OverObjClass carrying its own id and span, is the reference
        ' passed to GetOverObjWithoutRepeat.
        ovObj.obj = CurGraphy
        ovObj.id = curEle.Id.IntegerValue
        ovObj.upHeight = highHeight
        ovObj.downHeight = lowHeight

        Dim groupObjParam As New Collection
        Dim graphyIndex As Integer = 0
        ' Walls are inserted into quadTree under graphyIndex, and lineWallDic stores each wall's
        ' outline, midline and thickness under the same index so that a quadtree hit maps back to
        ' its wall; the two must stay in step.
        Dim quadTree As New QuadTreeClass
        Dim lineWallDic As New Dictionary(Of Integer, WallLineAndArea)
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            For Each curElem As Element In colCrossTWall
                ' colCrossTWall holds walls and other elements together; anything that is not a
                ' Wall takes the column branch below.
                If TypeOf curElem Is Wall Then

                    Dim up As Integer = 0
                    Dim down As Integer = 0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curElem, up, down)

                    ' The wall top is raised by 5 here and by 5 more inside the IsCross call, so
                    ' the test uses top+10 while the stored upHeight keeps top+5. For example, a
                    ' wall from 0 to 3000 is tested as 0 to 3010 and recorded as 0 to 3005.
                    up += 5

                    If IsCross(CInt(highHeight), CInt(lowHeight), up + 5, down, 0) = False Then Continue For

                    Dim curWallGraphy As CadLib.GraphicsBlock

                    ' The result of GetWallGraphy only gates the wall, since Nothing skips it; the
                    ' outline actually used is rebuilt further down from the midline.
                    curWallGraphy = GetWallGraphy(curElem)
                    If curWallGraphy Is Nothing Then Continue For

                    Dim wallLineObj As CadLib.GraphicsBlock = GetWallMidlineObj(curElem)
                    Dim ply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curElem)

                    ' The midline is passed through GetExtendWallLocation together with the other
                    ' crossing walls before it is widened into an outline.
                    wallLineObj = GetExtendWallLocation(wallLineObj, curElem, colCrossTWall)


                    ' GetAreaObj widens the midline using half the thickness rounded to an
                    ' integer, so a wall 200 thick passes 100.
                    curWallGraphy = GetAreaObj(wallLineObj, CInt(ply / 2))

                    If curWallGraphy IsNot Nothing Then
                        ' Only walls whose outline overlaps the board are indexed and clipped; the
                        ' others are dropped even though they passed the height test.
                        If IsOverGraphy1(CurGraphy, curWallGraphy) = True Then
                            Dim lw As New WallLineAndArea
                            lw.AreaObj = curWallGraphy
                            lw.lineObj = wallLineObj
                            lw.ply = ply

                            lineWallDic.Add(graphyIndex, lw) '将墙的信息保存到字典

                            quadTree.InsertObj(graphyIndex, curWallGraphy) '把墙放入四叉树

                            graphyIndex += 1
                            Dim curDarray() As CadLib.GraphicsBlock = Nothing
                            ' GetOverGraphy returns the parts of CurGraphy shared with the wall.
                            ' Each part becomes one OverObjClass tagged with the wall's id and
                            ' span, and it is stored both for the final sum and for the caller.
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, curWallGraphy, curDarray)

                            If Not curDarray Is Nothing AndAlso curDarray.Length <> 0 Then

                                For Each curDElem1 As CadLib.GraphicsBlock In curDarray
                                    Dim ovObj1 As New OverObjClass
                                    ovObj1.obj = curDElem1
                                    ovObj1.id = curElem.Id.IntegerValue
                                    ovObj1.upHeight = up
                                    ovObj1.downHeight = down

                                    groupObjParam.Add(ovObj1)
                                    GirderAndTWallObjParam.Add(ovObj1)

                                Next
                            End If

                        End If
                    End If
                Else
                    '柱子处理
                    Dim poleUp As Integer = 0
                    Dim poleDown As Integer = 0
                    ' Columns are height-tested with their own span and no padding. Their
                    ' footprint comes from GetComponentAreaGraphy, falling back to GetUpGraphy
                    ' when that gives Nothing.
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curElem, poleUp, poleDown)

                    If IsCross(CInt(highHeight), CInt(lowHeight), poleUp, poleDown, 0) = False Then Continue For
                    Dim curWallGraphy As CadLib.GraphicsBlock = Nothing
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, curElem, curWallGraphy)

                    If curWallGraphy Is Nothing Then

                        curWallGraphy = GetUpGraphy(PubModule.m_doc, PubModule.m_app, curElem)

                    End If

                    If curWallGraphy IsNot Nothing Then

                        Dim curPoleDarray() As GraphicsBlock = Nothing


                        ' A column with neither footprint is skipped silently; otherwise its
                        ' overlap parts are recorded the same way as wall parts.
                        Call GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, curWallGraphy, curPoleDarray)

                        If Not curPoleDarray Is Nothing AndAlso curPoleDarray.Length <> 0 Then
                            For Each curPoleElem As GraphicsBlock In curPoleDarray
                                Dim ovObj1 As New OverObjClass
                                ovObj1.obj = curPoleElem
                                ovObj1.id = curElem.Id.IntegerValue
                                ovObj1.upHeight = poleUp
                                ovObj1.downHeight = poleDown
                                groupObjParam.Add(ovObj1)
                                GirderAndTWallObjParam.Add(ovObj1)
                            Next
                        End If

                    End If

                End If
            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then

            For Each curElem As Element In colCrossGirder
                Dim up1 As Integer = 0
                Dim down1 As Integer = 0
                ' Unlike the wall and column helpers, this one receives the bottom before the top.
                ' The top is then padded by 5 for both the height test and the stored pieces.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curElem, down1, up1)
                up1 = up1 + 5
                If IsCross(CInt(highHeight), CInt(lowHeight), up1, down1, 0) = False Then Continue For

                ' IsSlantedBoardSubstractGirder decides, using xs, whether this girder is deducted
                ' from curEle; a False result skips the girder.
                If IsSlantedBoardSubstractGirder(curEle, xs, curElem) = False Then Continue For

                Dim girderAreaObj As CadLib.GraphicsBlock = Nothing

                ' Girders listed in colEndCrossGirder, keyed by their id string, get an extended
                ' outline built from their edge lines and the stored item for that key. All other
                ' girders use the plain outline.
                If colEndCrossGirder IsNot Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(CStr(curElem.Id.IntegerValue)) Then
                    '先获取梁构件的边线    
                    Dim curCubeLine = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curElem)
                    '构造延伸的面域是
                    girderAreaObj = BaseGraphy.ConstructExtensionGirderAreaObj(curElem, curCubeLine, colEndCrossGirder(CStr(curElem.Id.IntegerValue)), Nothing)
                Else
                    girderAreaObj = BaseGraphy.ConstructGirderAreaObj(curElem)
                End If

                If girderAreaObj IsNot Nothing Then

                    Dim isOverWall As Boolean = False

                    ' A girder counts as over a wall only when three things hold: the quadtree's
                    ' bounding-rectangle query finds the wall, the wall's outline truly overlaps
                    ' the girder, and IsAnGirder accepts the pair using the wall midline,
                    ' thickness, girder line and girder height. The first match ends the search.
                    If lineWallDic.Count <> 0 Then

                        Dim graphyHigh As Double = 0
                        Dim girderLine = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curElem)

                        Call ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curElem, 0, graphyHigh, PubModule.m_app)

                        For Each idx As Integer In quadTree.GetIdListByMBR(girderAreaObj.DblMbr)

                            Dim ww As WallLineAndArea = lineWallDic(idx)

                            If (IsOverGraphy1(ww.AreaObj, girderAreaObj)) Then

                                If IsAnGirder(ww.lineObj, ww.ply, girderLine, graphyHigh) = True Then
                                    isOverWall = True
                                    Exit For
                                End If

                            End If

                        Next

                    End If

                    If IsOverGraphy1(CurGraphy, girderAreaObj) = True Then
                        ' Girder parts over a wall get id 0 in groupObjParam, and the final loop
                        ' adds id 0 straight to GirderArea without any class-name lookup. When
                        ' isDedGirder is True, a separate record carrying the real id goes to
                        ' GirderAndTWallObjParam.
                        If isOverWall = True Then
                            '从道板中减掉梁的面积
                            Dim curDarray() As GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, girderAreaObj, curDarray)

                            If Not curDarray Is Nothing AndAlso curDarray.Length <> 0 Then
                                For Each curDElem As GraphicsBlock In curDarray
                                    Dim ovObj1 As New OverObjClass
                                    ovObj1.obj = curDElem
                                    ovObj1.id = 0
                                    ovObj1.upHeight = up1
                                    ovObj1.downHeight = down1
                                    groupObjParam.Add(ovObj1)
                                    If isDedGirder = True Then
                                        Dim ovObj3 As New OverObjClass
                                        ovObj3.obj = curDElem
                                        ovObj3.id = curElem.Id.IntegerValue
                                        ovObj3.upHeight = up1
                                        ovObj3.downHeight = down1

                                        GirderAndTWallObjParam.Add(ovObj3)
                                    End If
                                Next
                            End If

                        Else
                            ' Girders that are not over a wall keep their own id, so the final
                            ' loop classifies them by component class name. The caller receives
                            ' the same record only when isDedGirder is True.
                            Dim curDarray() As GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, girderAreaObj, curDarray)

                            If Not curDarray Is Nothing AndAlso curDarray.Length <> 0 Then
                                For Each curDarr As GraphicsBlock In curDarray
                                    Dim ovObj2 As New OverObjClass
                                    ovObj2.obj = curDarr
                                    ovObj2.id = curElem.Id.IntegerValue
                                    ovObj2.upHeight = up1
                                    ovObj2.downHeight = down1
                                    groupObjParam.Add(ovObj2)

                                    If isDedGirder = True Then
                                        GirderAndTWallObjParam.Add(ovObj2)
                                    End If


                                Next
                            End If


                        End If

                    End If

                End If

            Next
        End If

        '成品接受架
        If colJSJParam IsNot Nothing AndAlso colJSJParam.Count <> 0 Then
            ' JSJ and DG items are already OverObjClass pieces and are added as given, with no
            ' height or overlap test here.
            For Each curOP As OverObjClass In colJSJParam
                groupObjParam.Add(curOP)
                GirderAndTWallObjParam.Add(curOP)
            Next
        End If

        '模板
        If colDGParam IsNot Nothing AndAlso colDGParam.Count <> 0 Then
            For Each curOP As OverObjClass In colDGParam
                groupObjParam.Add(curOP)
                GirderAndTWallObjParam.Add(curOP)
            Next
        End If

        ' LJY spans are widened by 10 on each side, both for the height test and for the stored
        ' record, so 2800..3000 becomes 2790..3010. The whole outline is added unclipped once it
        ' overlaps the board, and it is not passed to the caller.
        If colCrossLJY IsNot Nothing AndAlso colCrossLJY.Count <> 0 Then


            For Each curElem As Element In colCrossLJY

                Dim up As Double
                Dim down As Double

                LJYClass.GetLJYAbsoluteUDHeight(PubModule.m_doc, curElem, up, down)
                If IsCross(CInt(highHeight), CInt(lowHeight), CInt(up + 10), CInt(down - 10), 0) = False Then Continue For

                Dim curWallGraphy As CadLib.GraphicsBlock = Nothing
                LJYClass.GetLJYAreaGraphy(PubModule.m_doc, curElem, curWallGraphy)


                If curWallGraphy IsNot Nothing Then
                    If IsOverGraphy1(CurGraphy, curWallGraphy) = True Then
                        Dim ovObj2 As New OverObjClass
                        ovObj2.obj = curWallGraphy
                        ovObj2.id = curElem.Id.IntegerValue
                        ovObj2.upHeight = up + 10
                        ovObj2.downHeight = down - 10
                        groupObjParam.Add(ovObj2)
                    End If
                End If

            Next
        End If

        '楼板面和框架构件的交集
        If colCrossSlabEdge IsNot Nothing AndAlso colCrossSlabEdge.Count <> 0 Then


            ' Slab edges use the same LJYClass height and outline helpers as LJY elements.
            For Each curElem As Element In colCrossSlabEdge

                Dim up As Double
                Dim down As Double

                LJYClass.GetLJYAbsoluteUDHeight(PubModule.m_doc, curElem, up, down)
                If IsCross(CInt(highHeight), CInt(lowHeight), CInt(up + 10), CInt(down - 10), 0) = False Then Continue For

                Dim curWallGraphy As CadLib.GraphicsBlock = Nothing
                LJYClass.GetLJYAreaGraphy(PubModule.m_doc, curElem, curWallGraphy)


                If curWallGraphy IsNot Nothing Then
                    If IsOverGraphy1(CurGraphy, curWallGraphy) = True Then

                        ' A slab edge whose bottom lies above the board's bottom is skipped, e.g.
                        ' an edge bottom of 3100 against a board bottom of 3000.
                        If down > lowHeight Then

                            Continue For
                        End If

                        Dim ovObj2 As New OverObjClass
                        ovObj2.obj = curWallGraphy
                        ovObj2.id = curElem.Id.IntegerValue
                        ovObj2.upHeight = up + 10
                        ovObj2.downHeight = down - 10
                        groupObjParam.Add(ovObj2)
                    End If
                End If

            Next
        End If

        '计算当前整体构件 面域中的 没有和当前扣减的墙壁构件相交（例如梁 ） 叠加的图形
        If groupObjParam.Count <> 0 Then
            Dim groupObjR As Collection = Nothing
            ' Column pieces in objPoleParam join the set only when something else has been
            ' gathered, and only for resolution; they are not copied to GirderAndTWallObjParam.
            If objPoleParam IsNot Nothing AndAlso objPoleParam.Count > 0 Then
                '将柱子加入集合
                For Each curOP As OverObjClass In objPoleParam
                    groupObjParam.Add(curOP)
                Next
            End If


            ' GetOverObjWithoutRepeat takes the board record, the three class-name lists and all
            ' gathered pieces, and returns in groupObjR the pieces that are summed below.
            GetOverObjWithoutRepeat(ovObj, colGirderBlgParam, colWallBlg2, colWallBlg1, Nothing, Nothing, groupObjParam, groupObjR)

            If groupObjR IsNot Nothing AndAlso groupObjR.Count > 0 Then
                Dim recNum As Integer = groupObjR.Count
                For index As Integer = 1 To recNum Step 1
                    Dim curOverObjR As OverObjClass = groupObjR.Item(index)
                    If IsDBNull(curOverObjR.id) = False Then
                        ' A piece counts only if its span contains the board's bottom within
                        ' 0.00001. With lowHeight 3000, a piece spanning 3000..3300 is kept, while
                        ' 3100..3300 or 2500..2990 is skipped.
                        If curOverObjR.downHeight - lowHeight > 0.00001 OrElse lowHeight - curOverObjR.upHeight > 0.00001 Then
                            Continue For
                        End If
                        If curOverObjR.id = 0 Then '是梁
                            GirderArea += curOverObjR.obj.CalcArea
                        Else

                            ' Each non-zero id is looked up in the document to get a class name,
                            ' and the branches below route the area to one total; a name that
                            ' matches no branch adds nothing. A slab edge is counted only when it
                            ' has no class name.
                            Dim curComName = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(curOverObjR.id)), m_doc, MerLangCR.GetString(4326))

                            If TypeOf (m_doc.GetElement(New ElementId(curOverObjR.id))) Is SlabEdge Then
                                If curComName IsNot Nothing AndAlso curComName.Length > 0 Then
                                    Continue For
                                End If
                                SlabEdgeArea += curOverObjR.obj.CalcArea()

                            ElseIf curComName = MerLangCR.GetString(6798) OrElse curComName = MerLangCR.GetString(3206) OrElse curComName = MerLangCR.GetString(6780) OrElse curComName = MerLangCR.GetString(6788) Then
                                GirderArea += curOverObjR.obj.CalcArea
                            ElseIf curComName = MerLangCR.GetString(4468) OrElse curComName = MerLangCR.GetString(4478) Then
                                TWallArea += curOverObjR.obj.CalcArea
                            ElseIf curComName = MerLangCR.GetString(11770) Then
                                LJYArea += curOverObjR.obj.CalcArea
                            ElseIf curComName = MerLangCR.GetString(2164) Then
                                JSJArea += curOverObjR.obj.CalcArea
                            ElseIf curComName = MerLangCR.GetString(2286) Then
                                DGArea += curOverObjR.obj.CalcArea
                            End If

                            ' Ids are keyed by their string form, so each element is recorded
                            ' once. col3DCheckId must be non-null by the time any piece with a
                            ' non-zero id reaches this line, and slab edges skipped above are not
                            ' recorded.
                            If col3DCheckId.Contains(curOverObjR.id.ToString) = False Then
                                col3DCheckId.Add(curOverObjR.id, curOverObjR.id.ToString)
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds one record per wall for the girder lookup. AreaObj is the widened outline placed in
    ''' the quadtree and tested for overlap, while lineObj and ply give IsAnGirder the extended
    ''' midline and the thickness from GetWallPlyByType.
    ''' </summary>
    Private Class WallLineAndArea
        Public AreaObj As CadLib.GraphicsBlock
        Public lineObj As CadLib.GraphicsBlock
        Public ply As Double
    End Class

End Class
