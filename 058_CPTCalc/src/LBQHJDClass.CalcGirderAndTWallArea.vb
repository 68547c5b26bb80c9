' Works out how much of a board's plan outline is covered by crossing poles, girders and walls,
' and adds the covered areas to separate pole, girder and wall totals. Each crossing element is
' first checked against the board's vertical range. Its plan outline is then tested against the
' board outline, and the overlap pieces are gathered into a local list and into the caller's
' shared list. Girders get an extra test against the wall areas already collected, so walls must
' be handled before girders. After that the gathered pieces are reduced by GetOverObjWithoutRepeat
' and measured one by one into the ByRef totals.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ProjectXmlAndImge

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Adds to PoleArea, GirderArea and TWallArea rather than resetting them, so the caller must
    ''' start them at zero. col3DCheckId must already exist, because Contains is called on it
    ''' unguarded. GirderAndTWallObjParam is created here when it comes in as Nothing. It collects
    ''' every overlap record this call makes, keyed by the real element id. colEndCrossGirder maps a
    ''' girder id string to the value passed to ConstructExtensionGirderAreaObj.
    ''' </summary>
    Private Sub CalcGirderAndTWallArea(ByVal BoardObj As CadLib.GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossGirder As Collection,
                                       ByVal colCrossTWall As Collection, ByVal isDedGrider As Boolean, ByVal objPoleParam As Collection, ByVal xs As Double,
                                       ByVal colEndCrossGirder As Collection, ByRef PoleArea As Double, ByRef GirderArea As Double, ByRef TWallArea As Double,
                                       ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        ' Nothing is computed, and no ByRef argument is touched, unless at least one of the three
        ' crossing collections holds an element.
        If (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0) OrElse
           (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0) OrElse
           (Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0) Then
            ' Existing entries are kept, so records from earlier calls stay in front of the new
            ' ones.
            If GirderAndTWallObjParam Is Nothing Then GirderAndTWallObjParam = New Collection()
            ' Each name is added with itself as key. A second Add of the same string would throw
            ' on the duplicate key.
            Dim colPole As Collection = New Collection
            colPole.Add(ProjectXmlAndImge.ComponentString.Post_Metal, ProjectXmlAndImge.ComponentString.Post_Metal)
            colPole.Add(ProjectXmlAndImge.ComponentString.Post_Concrete, ProjectXmlAndImge.ComponentString.Post_Concrete)
            colPole.Add(ProjectXmlAndImge.ComponentString.Post_nmg, ProjectXmlAndImge.ComponentString.Post_nmg)
            colPole.Add(ProjectXmlAndImge.ComponentString.Post_Stone, ProjectXmlAndImge.ComponentString.Post_Stone)
            colPole.Add(ProjectXmlAndImge.ComponentString.Post_nm, ProjectXmlAndImge.ComponentString.Post_nm)

            ' Wall class names, passed with the pole and girder lists to GetOverObjWithoutRepeat.
            Dim colTWall As Collection = New Collection
            colTWall.Add(ProjectXmlAndImge.ComponentString.BasicWall_Wall, ProjectXmlAndImge.ComponentString.BasicWall_Wall)
            colTWall.Add(ProjectXmlAndImge.ComponentString.BasicWall_CurtainWall, ProjectXmlAndImge.ComponentString.BasicWall_CurtainWall)

            ' Girder class names for the same call.
            Dim colGirder As Collection = New Collection
            colGirder.Add(ProjectXmlAndImge.ComponentString.Girder_GLJGS, ProjectXmlAndImge.ComponentString.Girder_GLJGS)
            colGirder.Add(ProjectXmlAndImge.ComponentString.Girder_HNTGL, ProjectXmlAndImge.ComponentString.Girder_HNTGL)
            colGirder.Add(ProjectXmlAndImge.ComponentString.Girder_GJGL, ProjectXmlAndImge.ComponentString.Girder_GJGL)
            colGirder.Add(ProjectXmlAndImge.ComponentString.Girder_SSGL, ProjectXmlAndImge.ComponentString.Girder_SSGL)
            colGirder.Add(ProjectXmlAndImge.ComponentString.Girder_MUGL, ProjectXmlAndImge.ComponentString.Girder_MUGL)

            'curEle 本体(LBQHJD)
            Dim box As BoundingBoxXYZ = curEle.BoundingBox(PubModule.m_doc.GetElement(curEle.OwnerViewId))
            ' Revit reports lengths in feet, and 304.8 turns them into millimetres. All later
            ' height comparisons are in millimetres. For example, a box bottom of 10 ft gives
            ' 3048.
            Dim topHeight As Double = box.Max.Z * 304.8
            Dim downHeight As Double = box.Min.Z * 304.8 '底部高度
            ' Wraps the board itself, with its own id and heights, for GetOverObjWithoutRepeat.
            ' CType to Integer rounds the millimetre heights to whole numbers.
            Dim BoardObjParam As New CptLib.OverObjClass
            BoardObjParam.obj = BoardObj
            BoardObjParam.id = curEle.Id.IntegerValue
            BoardObjParam.upHeight = CType(topHeight, Integer)
            BoardObjParam.downHeight = CType(downHeight, Integer)

            ' Holds this call's overlap records: whole pole outlines, clipped wall and girder
            ' pieces, and later the caller's objPoleParam items.
            Dim objParam As Collection = New Collection '每个地界投影上的构建相关信息(GirderAndTWallObjParam有太柱的轮廓)
            ' Each pole must pass the height test before its outline is fetched or compared.
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then '水平投影不相关的太柱
                Dim GraphicsObj As CadLib.GraphicsBlock
                For Each ePole As Element In colCrossPole
                    Dim upHeight As Integer = 0 '顶部高度
                    Dim buttomHeight As Integer = 0
                    ' The upper and lower heights come back through ByRef and stay 0 if the call
                    ' sets nothing.
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ePole, upHeight, buttomHeight)
                    ' The zero last argument is passed as the tolerance to IsCross.
                    If IsCross(topHeight, downHeight, upHeight, buttomHeight, 0) Then
                        GraphicsObj = Nothing
                        ' The area outline from GetComponentAreaGraphy is used first. GetUpGraphy
                        ' is the fallback when that gives Nothing. Poles with neither outline are
                        ' skipped.
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ePole, GraphicsObj)
                        If GraphicsObj Is Nothing Then
                            GraphicsObj = GetUpGraphy(PubModule.m_doc, PubModule.m_app, ePole)
                        End If
                        If Not GraphicsObj Is Nothing Then
                            ' The whole pole outline is stored once it touches the board, not the
                            ' clipped overlap. Walls and girders, by contrast, store only the
                            ' pieces from GetOverGraphy.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(BoardObj, GraphicsObj) Then
                                Dim info As New CptLib.OverObjClass
                                info.obj = GraphicsObj
                                info.id = ePole.Id.IntegerValue
                                info.upHeight = upHeight
                                info.downHeight = buttomHeight
                                ' The same record object goes into both lists.
                                GirderAndTWallObjParam.Add(info)
                                objParam.Add(info)
                            End If
                        End If
                    End If
                Next
            End If

            ' Keeps each wall's area outline, midline and thickness so the girder loop below can
            ' test girders against them.
            Dim objWallParam As Collection = New Collection  '每个地界投影上的Twall相关信息
            Dim GraphicsObj_s() As CadLib.GraphicsBlock
            ' Real Wall elements get an area built from their midline and thickness. Any other
            ' element in this collection goes through the pole-style path in the Else branch.
            If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0 Then '水平投影不相关的TWall
                For Each eTwall As Element In colCrossTWall
                    If TypeOf (eTwall) Is Wall Then
                        Dim upHeight As Integer = 0 '顶部高度
                        Dim buttomHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, eTwall, upHeight, buttomHeight)
                        ' Keeps the wall only if its bottom is not above the board bottom and its
                        ' top is not below it, allowing 0.00001 mm. With the board bottom at 3000,
                        ' a wall from 0 to 3000 is kept, while one from 3200 to 6000 is dropped
                        ' because 3200 - 3000 > 0.00001.
                        If Not (buttomHeight - downHeight > 0.00001 OrElse downHeight - upHeight > 0.00001) Then
                            Dim wallObj As CadLib.GraphicsBlock = GetWallGraphy(eTwall)
                            Dim tempLineObj As CadLib.GraphicsBlock = GetWallMidlineObj(eTwall)
                            Dim sWidth As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, eTwall)
                            ' The midline is adjusted against the other crossing walls before the
                            ' area is built. The stored lineObj is this adjusted line.
                            tempLineObj = GetExtendWallLocation(tempLineObj, eTwall, colCrossTWall)

                            ' Offsets the adjusted midline by half the thickness on each side, so
                            ' a 200 mm wall gives 100 mm either way. This result replaces wallObj
                            ' before the overlap test.
                            wallObj = GetAreaObj(tempLineObj, sWidth / 2)
                            If Not (wallObj Is Nothing) Then
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(BoardObj, wallObj) Then

                                    ' Recorded whenever the wall area touches the board, even if
                                    ' GetOverGraphy below returns no pieces.
                                    Dim info As New WallLineAndArea
                                    info.AreaObj = wallObj
                                    info.lineObj = tempLineObj
                                    info.ply = sWidth
                                    objWallParam.Add(info)

                                    ' ss receives the clipped overlap pieces of board and wall.
                                    ' Each piece becomes its own record carrying the wall's id and
                                    ' heights.
                                    Dim ss() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardObj, wallObj, ss)
                                    If Not (ss Is Nothing OrElse ss.Length = 0) Then
                                        For Each sObj As CadLib.GraphicsBlock In ss
                                            Dim info2 As New CptLib.OverObjClass
                                            info2.obj = sObj
                                            info2.id = eTwall.Id.IntegerValue
                                            info2.upHeight = upHeight
                                            info2.downHeight = buttomHeight
                                            objParam.Add(info2)
                                            GirderAndTWallObjParam.Add(info2)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Non-wall elements from the wall collection are measured like poles. They
                        ' differ only in storing the clipped pieces, not the whole outline.
                        Dim upHeight As Integer = 0 '顶部高度
                        Dim buttomHeight As Integer = 0
                        ' Uses the pole height routine because the element is not a Wall.
                        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, eTwall, upHeight, buttomHeight)

                        Dim GraphicsObj As CadLib.GraphicsBlock
                        ' The same zero-tolerance height test as for poles.
                        If IsCross(topHeight, downHeight, upHeight, buttomHeight, 0) Then
                            GraphicsObj = Nothing
                            Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, eTwall, GraphicsObj)
                            If GraphicsObj Is Nothing Then
                                GraphicsObj = GetUpGraphy(PubModule.m_doc, PubModule.m_app, eTwall)
                            End If
                            If Not GraphicsObj Is Nothing Then
                                GraphicsObj_s = Nothing
                                ' GraphicsObj_s is cleared before each call, so pieces from an
                                ' earlier element cannot be reused.
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardObj, GraphicsObj, GraphicsObj_s)
                                If Not (GraphicsObj_s Is Nothing OrElse GraphicsObj_s.Length = 0) Then
                                    For Each sObj As CadLib.GraphicsBlock In GraphicsObj_s
                                        Dim info2 As New CptLib.OverObjClass
                                        info2.obj = sObj
                                        info2.id = eTwall.Id.IntegerValue
                                        info2.upHeight = upHeight
                                        info2.downHeight = buttomHeight
                                        objParam.Add(info2)
                                        GirderAndTWallObjParam.Add(info2)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Girders are handled after walls, because the hidden-girder test below reads
            ' objWallParam.
            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then  '水平投影不相关的大梁
                For Each eGirder As Element In colCrossGirder
                    Dim upHeight As Integer = 0 '顶部高度
                    Dim buttomHeight As Integer = 0
                    ' This call takes the bottom height before the top, the reverse of the pole
                    ' and wall calls.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, eGirder, buttomHeight, upHeight)
                    ' Raises the girder top by 5 mm before the height test. A girder whose top
                    ' sits just under the board bottom can then still count as crossing.
                    upHeight = upHeight + 5
                    If IsCross(topHeight, downHeight, upHeight, buttomHeight, 0) Then
                        ' Only girders that IsSlantedBoardSubstractGirder accepts for this board
                        ' and xs go on to the area work.
                        If IsSlantedBoardSubstractGirder(curEle, xs, eGirder) = True Then '如果是斜板，则扣减大梁面积
                            Dim QFAreaObj As CadLib.GraphicsBlock = Nothing
                            ' A girder listed in colEndCrossGirder gets its area built from its
                            ' midline and the stored entry. Other girders use the plain area from
                            ' ConstructGirderAreaObj.
                            If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(CStr(eGirder.Id.IntegerValue)) Then
                                Dim QFLineObj As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                                QFAreaObj = ConstructExtensionGirderAreaObj(eGirder, QFLineObj, colEndCrossGirder(CStr(eGirder.Id.IntegerValue)), Nothing)
                            Else
                                QFAreaObj = ConstructGirderAreaObj(eGirder)
                            End If
                            If Not QFAreaObj Is Nothing Then
                                ' Set when a collected wall overlapping the girder passes
                                ' IsAnGirder with the girder's midline and height.
                                Dim blnAnGirder As Boolean = False
                                ' With no walls collected the loop is skipped, and every girder
                                ' takes the Else branch below.
                                If objWallParam.Count <> 0 Then
                                    Dim GirderHeight As Double = 0
                                    Dim GirderMidLineObj As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, eGirder)
                                    ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, eGirder, 0, GirderHeight, PubModule.m_app)
                                    ' The first matching wall settles the flag, so later walls are
                                    ' not tested.
                                    For Each eWallInfo As WallLineAndArea In objWallParam
                                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(eWallInfo.AreaObj, QFAreaObj) Then
                                            If IsAnGirder(eWallInfo.lineObj, eWallInfo.ply, GirderMidLineObj, GirderHeight) = True Then
                                                blnAnGirder = True
                                                Exit For
                                            End If

                                        End If
                                    Next
                                End If

                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(BoardObj, QFAreaObj) Then
                                    ' The flagged branch stores each piece twice. In objParam it
                                    ' gets id 0, which the tally below adds straight to GirderArea
                                    ' without a class lookup. In the shared list it gets the
                                    ' girder id.
                                    If blnAnGirder = True Then
                                        Dim ss() As CadLib.GraphicsBlock = Nothing
                                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardObj, QFAreaObj, ss)
                                        If Not (ss Is Nothing OrElse ss.Length = 0) Then
                                            For Each sObj As CadLib.GraphicsBlock In ss
                                                Dim info1 As New CptLib.OverObjClass
                                                info1.obj = sObj
                                                ' Id 0 also keeps these pieces out of col3DCheckId,
                                                ' since that step sits in the non-zero branch.
                                                info1.id = 0
                                                info1.upHeight = upHeight
                                                info1.downHeight = buttomHeight
                                                objParam.Add(info1)

                                                Dim info2 As New CptLib.OverObjClass
                                                info2.obj = sObj
                                                info2.id = eGirder.Id.IntegerValue
                                                info2.upHeight = upHeight
                                                info2.downHeight = buttomHeight
                                                GirderAndTWallObjParam.Add(info2)
                                            Next
                                        End If
                                    Else
                                        ' Unflagged girders store one record with the girder id in
                                        ' both lists, and the tally later sorts it by class name.
                                        Dim ss() As CadLib.GraphicsBlock = Nothing
                                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, BoardObj, QFAreaObj, ss)
                                        If Not (ss Is Nothing OrElse ss.Length = 0) Then
                                            For Each sObj As CadLib.GraphicsBlock In ss
                                                Dim info As New CptLib.OverObjClass
                                                info.obj = sObj
                                                info.id = eGirder.Id.IntegerValue
                                                info.upHeight = upHeight
                                                info.downHeight = buttomHeight
                                                objParam.Add(info)
                                                GirderAndTWallObjParam.Add(info)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If


            ' The caller's objPoleParam items are appended only when this call found some overlap
            ' of its own. If none was found, no area is added even if objPoleParam is full.
            If objParam.Count <> 0 Then
                If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
                    For Each ep As CptLib.OverObjClass In objPoleParam
                        objParam.Add(ep)
                    Next
                End If
                Dim ObjParamList As Collection = Nothing
                ' Passes the board record, the three class lists and all gathered records. Only
                ' the returned ObjParamList is measured.
                Call GetOverObjWithoutRepeat(BoardObjParam, colPole, colGirder, colTWall, Nothing, Nothing, objParam, ObjParamList)
                If Not ObjParamList Is Nothing AndAlso ObjParamList.Count > 0 Then
                    ' The loop runs from 1 because VB Collection indexes start at 1.
                    For i As Integer = 1 To ObjParamList.Count
                        Dim ObjParamItem As CptLib.OverObjClass = ObjParamList(i)
                        ' Records whose id is DBNull are skipped with no area and no id recorded.
                        If IsDBNull(ObjParamItem.id) Then Continue For
                        ' The same vertical rule as for walls, now against each record's stored
                        ' heights. With the board bottom at 3000, a record from 2800 to 3500
                        ' counts, while one from 3100 to 3600 does not.
                        If Not (ObjParamItem.downHeight - downHeight > 0.00001 OrElse downHeight - ObjParamItem.upHeight > 0.00001) Then
                            ' Id 0 marks a girder piece flagged by IsAnGirder above.
                            If ObjParamItem.id = 0 Then
                                GirderArea = GirderArea + ObjParamItem.obj.CalcArea()
                            Else
                                ' Looks the element up by id and sorts its area by the class name
                                ' returned.
                                Dim strStyle As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(ObjParamItem.id)), PubModule.m_doc, ProjectXmlAndImge.ComponentString.Wall_Outline_Span)
                                ' A blank class name is counted as a pole.
                                If strStyle = ProjectXmlAndImge.ComponentString.Post_Metal OrElse
                                                strStyle = ProjectXmlAndImge.ComponentString.Post_Concrete OrElse
                                                strStyle = ProjectXmlAndImge.ComponentString.Post_nmg OrElse
                                                strStyle = ProjectXmlAndImge.ComponentString.Post_Stone OrElse
                                                strStyle = "" Then

                                    ' CalcArea is added as returned, with no unit conversion here.
                                    PoleArea = PoleArea + ObjParamItem.obj.CalcArea()
                                ElseIf strStyle = ProjectXmlAndImge.ComponentString.Girder_SSGL OrElse
                                        strStyle = ProjectXmlAndImge.ComponentString.Girder_GLJGS OrElse
                                        strStyle = ProjectXmlAndImge.ComponentString.Girder_HNTGL OrElse
                                        strStyle = ProjectXmlAndImge.ComponentString.Girder_GJGL Then

                                    ' Girder classes matched here add to GirderArea, just as the
                                    ' id 0 pieces do.
                                    GirderArea = GirderArea + ObjParamItem.obj.CalcArea()
                                ElseIf strStyle = ProjectXmlAndImge.ComponentString.BasicWall_Wall OrElse
                                        strStyle = ProjectXmlAndImge.ComponentString.BasicWall_CurtainWall Then

                                    ' A class name matching none of the three branches adds no
                                    ' area, but its id is still recorded below.
                                    TWallArea = TWallArea + ObjParamItem.obj.CalcArea()
                                End If
                                ' Ids are keyed by their string form, so each element goes into
                                ' col3DCheckId only once across all its pieces and across calls
                                ' that share the collection.
                                If Not col3DCheckId.Contains(ObjParamItem.id.ToString) Then
                                    col3DCheckId.Add(ObjParamItem.id, ObjParamItem.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

End Class
