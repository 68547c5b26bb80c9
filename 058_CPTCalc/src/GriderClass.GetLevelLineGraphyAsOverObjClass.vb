' Cuts a girder's reference line into the pieces that lie over neighbouring objects: intersecting
' floors, stair landings, same-layer items, canopies, directed and connected level lines, parallel
' girders and pole/wall/girder areas. Each piece is tagged with that object's top and bottom
' height, its element id and a fixed priority. GetLevelLineGraphy first reads the girder's height
' values and plan outline, then runs one independent pass per collection, each appending to a
' single result list. Floors, landings and canopies contribute only when IsCross finds their
' height range crossing the girder's, and pieces inside floor openings go to a separate list
' returned through the ByRef argument. The method reads the members m_doc, m_app, curEle, colTYTG
' and curCalcRuleName.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports System.Math
Imports GraphicsMathLib
Imports CadLib
Imports CptLib
Imports HostModelClass

Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports ElevationLib.frmMain
Imports ElevationLib.MemoryProperDataClass

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "共用用到的函数"

    ''' <summary>
    ''' 得到搜索线框
    ''' </summary>
    ''' <param name="girder"></param>
    ''' <param name="isSpecial"></param>
    ''' <param name="xs">搜索范围</param>
    ''' <param name="lineGraphy">参考线图元数据</param>
    ''' <param name="colParallelGirderParam">平行梁GraphicsBlock集合</param>
    ''' <param name="poleWallGirderAreaParam">平行柱墙梁GraphicsBlock集合</param>
    ''' <param name="colCrossFloor">相交楼板集合</param>
    ''' <param name="colCrossStairs">相交楼梯平台集合</param>
    ''' <param name="colTYTGParam">同一图层图元集合</param>
    ''' <param name="colYXParam">有向集合</param>
    ''' <param name="colLJYParam">连接有集合</param>
    ''' <param name="colCrossYP">相交雨蓬集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLevelLineGraphy(ByVal girder As Element, ByVal isSpecial As Boolean, _
                                        ByVal xs As Double, ByVal lineGraphy As GraphicsBlock, _
                                        ByVal colParallelGirderParam As Collection, _
                                        ByVal poleWallGirderAreaParam As Collection, _
                                        ByVal colCrossFloor As Collection, _
                                        ByVal colCrossStairs As Collection, _
                                        ByVal colTYTGParam As Collection, _
                                        ByVal colYXParam As Collection, _
                                        ByVal colLJYParam As Collection, _
                                        ByVal colCrossYP As Collection, ByRef colFloorHoleLevelGraphy As List(Of OverObjClass), ByVal isLL As Boolean) As List(Of OverObjClass)
        '结果集合
        Dim resultCol As New List(Of OverObjClass)
        ' Unless isSpecial is set, the method returns an empty list at once when none of the seven
        ' tested collections holds anything; colFloorHoleLevelGraphy is then left as the caller
        ' passed it. poleWallGirderAreaParam is not part of this test, so pole/wall areas alone do
        ' not prevent the early exit.
        If Not isSpecial Then
            If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso _
            (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso _
            (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) AndAlso _
            (colYXParam Is Nothing OrElse colYXParam.Count = 0) AndAlso _
            (colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Count = 0) AndAlso _
            (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso _
            (colCrossYP Is Nothing OrElse colCrossYP.Count = 0) Then
                Return resultCol
            End If
        End If
        ' The hole list is replaced with a new list on every call that gets past the early exit,
        ' so the caller receives only the floor-opening pieces found in this call.
        colFloorHoleLevelGraphy = New List(Of OverObjClass)
        Dim elevation As Double = 0

        Dim distance As Double = 0

        ' elevation and distance, passed to GetQFAbsoluteUDHeight for the girder, are the girder
        ' side of every IsCross height test below.
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, distance, elevation)
        ' Plan outline of the girder; the floor, landing, canopy and parallel-girder passes test
        ' it with IsOverGraphy1 to decide whether overlapping pieces must be filtered against the
        ' part of the other object that lies outside the girder.
        Dim girderAreaGraphy As GraphicsBlock = ConstructGirderAreaObj(girder)
        '计算相交楼板层线
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each tmpFloor As Element In colCrossFloor
                ' The thickness factor defaults to 1; only elements that are not a FamilyInstance
                ' read their factor through BoardClass.GetBoardXS.
                Dim tmpFloorBLevel As Double = 1
                If TypeOf tmpFloor Is FamilyInstance = False Then
                    tmpFloorBLevel = BoardClass.GetBoardXS(tmpFloor.Document, m_app, tmpFloor, False)
                End If
                ' A floor is skipped only when xs differs from 1 and the floor's factor equals 1,
                ' both within 0.0001. For example, xs = 1.2 with factor 1 skips the floor, xs = 1
                ' always processes it, and xs = 1.2 with factor 0.5 processes it.
                If Not (Abs(xs - 1) > 0.0001) OrElse Not (Abs(tmpFloorBLevel - 1) < 0.0001) Then
                    Dim tmpUpHeight As Integer = 0
                    Dim tmpDownHeight As Integer = 0
                    ' With a factor of 1 the floor's own absolute top and bottom heights are used.
                    ' Otherwise the heights are rebuilt from the actual bottom face, so the factor
                    ' can scale the thickness.
                    If Abs(tmpFloorBLevel - 1) < 0.0001 Then
                        GetBoardAbsoluteUDHeight(m_doc, tmpFloor, tmpUpHeight, tmpDownHeight)
                    Else
                        ' The scaled-thickness path also requires the floor's solid to intersect
                        ' curEle; otherwise the floor is skipped.
                        If Not Intersect.IsSolidIntersect(curEle, tmpFloor) Then Continue For
                        Dim faceBottom As PlanarFace = Nothing
                        ' Floors, ceilings and footprint or extrusion roofs give their bottom face
                        ' through GetHostObjectBottomFace; any other element gets it through the
                        ' face argument of GetBottomCurveArray, and a missing face skips the
                        ' element.
                        If TypeOf tmpFloor Is Floor OrElse _
                        TypeOf tmpFloor Is Ceiling OrElse _
                        TypeOf tmpFloor Is FootPrintRoof OrElse _
                        TypeOf tmpFloor Is ExtrusionRoof Then
                            faceBottom = CalcGeometry3D.GetHostObjectBottomFace(tmpFloor)
                        Else
                            CalcGeometry3D.GetBottomCurveArray(tmpFloor.Document, m_app, tmpFloor, False, faceBottom)
                        End If
                        If faceBottom Is Nothing Then Continue For
                        Dim begPnt As PointDouble
                        Dim endPnt As PointDouble
                        lineGraphy.GetBegEndPoint(begPnt, endPnt)
                        Dim thickness As Double = GetBoardPlyByType(m_doc, tmpFloor)
                        ' Midpoint of the reference line. Its coordinates are in millimetres, and
                        ' dividing by 304.8 converts them to feet, Revit's internal length unit,
                        ' to match the face geometry.
                        Dim cx As Double = (begPnt.X + endPnt.X) / 2 / 304.8
                        Dim cy As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8
                        ' Height of the possibly sloped bottom plane above that midpoint. From
                        ' n·(p − origin) = 0 it follows that z = origin.Z − (n.X·(cx − origin.X) +
                        ' n.Y·(cy − origin.Y)) / n.Z, converted back to millimetres. For a level
                        ' face n = (0,0,±1), so z is simply origin.Z. Assigning the result to an
                        ' Integer rounds it to whole millimetres.
                        tmpDownHeight = (faceBottom.Origin.Z - (faceBottom.FaceNormal.X * (cx - faceBottom.Origin.X) + faceBottom.FaceNormal.Y * (cy - faceBottom.Origin.Y)) / faceBottom.FaceNormal.Z) * 304.8
                        ' The top is the bottom plus the type thickness scaled by the factor; for
                        ' example, bottom 3000, thickness 120 and factor 0.5 give a top of 3060.
                        tmpUpHeight = tmpDownHeight + thickness * tmpFloorBLevel
                    End If
                    ' Only floors whose top-to-bottom range crosses the girder's range contribute
                    ' pieces.
                    If IsCross(elevation, distance, tmpUpHeight, tmpDownHeight, 0) Then
                        '底面的平面面积绘图数据
                        Dim bottomAreaGraphy As GraphicsBlock = GetBoardBottomAreaObj(tmpFloor)
                        If bottomAreaGraphy IsNot Nothing Then
                            Dim overObjAry As GraphicsBlock() = Nothing
                            ' overObjAry receives the pieces of the reference line that lie over
                            ' the floor's bottom outline.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomAreaGraphy, overObjAry)
                            '计算重合部分
                            If overObjAry IsNot Nothing Then
                                '如果在板内,不包括顶板
                                If OverlayClass.IsOverGraphy1(girderAreaGraphy, bottomAreaGraphy) _
                                AndAlso Not curCalcRuleName.Contains("Calculate GirderPart Bottom not overlay lines") Then
                                    ' Two conditions apply here: the girder outline lies over the
                                    ' floor, and the current rule name lacks the "bottom not
                                    ' overlay lines" option. When both hold, the floor outline
                                    ' minus the girder outline is built, and a piece is kept only
                                    ' if it overlaps one of those remaining parts. If that
                                    ' subtraction yields Nothing, every piece is kept.
                                    Dim notOverObjAry As UnionBlock() = Nothing
                                    OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, bottomAreaGraphy, girderAreaGraphy, notOverObjAry)
                                    For Each notOverObj As CadLib.GraphicsBlock In overObjAry
                                        '如果在区域外，不算
                                        If notOverObjAry IsNot Nothing Then
                                            ' bNotIn stays True, and the piece is dropped, unless
                                            ' some remaining part overlaps the piece.
                                            Dim bNotIn As Boolean = True
                                            For Each notPart As UnionBlock In notOverObjAry
                                                If OverlayClass.IsOverGraphy(notPart, notOverObj) Then
                                                    bNotIn = False
                                                    Exit For
                                                End If
                                            Next
                                            If bNotIn Then
                                                Continue For
                                            End If
                                        End If
                                        '生成结果
                                        Dim tmpOverObj As New OverObjClass
                                        tmpOverObj.obj = notOverObj
                                        '顶标高
                                        tmpOverObj.upHeight = tmpUpHeight
                                        '底标高
                                        tmpOverObj.downHeight = tmpDownHeight
                                        ' The result carries the floor's id and PRI_2 together
                                        ' with the heights computed above.
                                        tmpOverObj.id = tmpFloor.Id.IntegerValue
                                        tmpOverObj.priority = PRI_2
                                        resultCol.Add(tmpOverObj)
                                    Next
                                Else
                                    ' When the girder is not over the floor, or the rule option is
                                    ' set, every overlapping piece is kept without filtering.
                                    For Each notOverObj As GraphicsBlock In overObjAry
                                        Dim tmpOverObj As New OverObjClass
                                        tmpOverObj.obj = notOverObj
                                        '顶标高
                                        tmpOverObj.upHeight = tmpUpHeight
                                        '底标高
                                        tmpOverObj.downHeight = tmpDownHeight
                                        tmpOverObj.priority = PRI_2
                                        tmpOverObj.id = tmpFloor.Id.IntegerValue
                                        resultCol.Add(tmpOverObj)
                                    Next
                                End If
                                ' Floor openings are examined only when the reference line
                                ' overlaps the floor's bottom outline. Their pieces go to
                                ' colFloorHoleLevelGraphy, not to the main result.
                                Dim holeCol As Collection = GetHoleObj(PubModule.m_doc, PubModule.m_app, tmpFloor)
                                If holeCol IsNot Nothing AndAlso holeCol.Count > 0 Then
                                    For Each tmpHole As GraphicsBlock In holeCol
                                        ' This reuses overObjAry, so after the loop it holds the
                                        ' overlap with the last opening rather than with the
                                        ' floor.
                                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tmpHole, overObjAry)
                                        If overObjAry IsNot Nothing Then
                                            ' Opening pieces are recorded only when the girder
                                            ' outline lies over the floor, and without the
                                            ' rule-name check used for the floor itself.
                                            If OverlayClass.IsOverGraphy1(girderAreaGraphy, bottomAreaGraphy) Then
                                                For Each notOverObj As GraphicsBlock In overObjAry
                                                    ' Pieces that IsLineOnAreaGraphyPath reports as
                                                    ' running along the opening's outline are dropped;
                                                    ' the rest are recorded with the floor's heights and
                                                    ' PRI_2.
                                                    If GraphyMath.IsLineOnAreaGraphyPath(notOverObj, tmpHole) = False Then
                                                        Dim tmpOverObj As New OverObjClass
                                                        tmpOverObj.obj = notOverObj
                                                        '顶标高
                                                        tmpOverObj.upHeight = tmpUpHeight
                                                        '底标高
                                                        tmpOverObj.downHeight = tmpDownHeight
                                                        tmpOverObj.priority = PRI_2
                                                        tmpOverObj.id = tmpFloor.Id.IntegerValue
                                                        colFloorHoleLevelGraphy.Add(tmpOverObj)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '计算相交楼梯平台
        If Not colCrossStairs Is Nothing AndAlso colCrossStairs.Count <> 0 Then
            ' The For Each casts each item to StairsLanding, so any other element type in
            ' colCrossStairs raises a cast error.
            For Each landing As StairsLanding In colCrossStairs '楼梯平台
                Dim sLandingStairs As Stairs = landing.GetStairs() '楼梯平台的休息平台的梯段
                ' The code treats the landing's base elevation as an offset from the bottom of its
                ' stairs' bounding box. For a model element the owner view id is invalid,
                ' GetElement returns Nothing and BoundingBox(Nothing) gives the model extents.
                Dim boundingBox As BoundingBoxXYZ = sLandingStairs.BoundingBox(m_doc.GetElement(sLandingStairs.OwnerViewId))
                Dim landing_len As Double = landing.Parameter(BuiltInParameter.STAIRS_LANDING_BASE_ELEVATION).AsDouble * 304.8
                Dim landing_hei As Double = landing.Parameter(BuiltInParameter.STAIRS_LANDING_THICKNESS).AsDouble * 304.8
                ' Example: a stairs box bottom at 3000 mm, a base elevation of 1500 mm and a
                ' thickness of 150 mm give up = 4500 and down = 4350.
                Dim up As Double = boundingBox.Min.Z * 304.8 + landing_len
                Dim down As Double = up - landing_hei
                ' Here the landing range is passed first and the girder range second.
                If IsCross(up, down, elevation, distance, 0) Then
                    Dim areaGraphy As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(PubModule.m_doc, PubModule.m_app, landing)
                    If areaGraphy IsNot Nothing Then
                        Dim overObjAry As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaGraphy, overObjAry)
                        '计算重合部分
                        If overObjAry IsNot Nothing Then
                            '如果在板内
                            If OverlayClass.IsOverGraphy1(girderAreaGraphy, areaGraphy) Then
                                ' Same filtering as for floors, with no rule-name option: when the
                                ' girder lies over the landing, a piece is kept only if it
                                ' overlaps part of the landing outside the girder.
                                Dim notOverObjAry As UnionBlock() = Nothing
                                OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, areaGraphy, girderAreaGraphy, notOverObjAry)
                                For Each notOverObj As CadLib.GraphicsBlock In overObjAry
                                    '如果在区域外，不算
                                    If notOverObjAry IsNot Nothing Then
                                        Dim bNotIn As Boolean = True
                                        For Each notPart As UnionBlock In notOverObjAry
                                            If OverlayClass.IsOverGraphy(notPart, notOverObj) Then
                                                bNotIn = False
                                                Exit For
                                            End If
                                        Next
                                        If bNotIn Then
                                            Continue For
                                        End If
                                    End If
                                    '生成结果
                                    Dim tmpOverObj As New OverObjClass
                                    tmpOverObj.obj = notOverObj
                                    '顶标高
                                    tmpOverObj.upHeight = up
                                    '底标高
                                    tmpOverObj.downHeight = down
                                    tmpOverObj.priority = PRI_4 '过梁切大平台边缘优先级PRI_4
                                    tmpOverObj.id = landing.Id.IntegerValue
                                    resultCol.Add(tmpOverObj)
                                Next
                            Else
                                ' When the girder is not over the landing, every overlapping piece
                                ' is kept, with PRI_4.
                                For Each notOverObj As GraphicsBlock In overObjAry
                                    Dim tmpOverObj As New OverObjClass
                                    tmpOverObj.obj = notOverObj
                                    '顶标高
                                    tmpOverObj.upHeight = up
                                    '底标高
                                    tmpOverObj.downHeight = down
                                    tmpOverObj.priority = PRI_4 '过梁切大平台边缘优先级PRI_4
                                    tmpOverObj.id = landing.Id.IntegerValue
                                    resultCol.Add(tmpOverObj)
                                Next
                            End If

                        End If
                    End If
                End If
            Next
        End If
        '计算同一图层
        If colTYTGParam IsNot Nothing AndAlso colTYTGParam.Count > 0 Then
            ' overObjAry is declared once and shared by every item of this pass.
            Dim overObjAry As GraphicsBlock() = Nothing
            For Each qtOverObj As OverObjClass In colTYTGParam
                Dim levelPrior As Integer = PRI_5
                ' Items without geometry, or with an id that is DBNull or 0, cannot be matched to
                ' an element and are skipped.
                If qtOverObj.obj Is Nothing OrElse IsDBNull(qtOverObj.id) OrElse qtOverObj.id = 0 Then
                    Continue For
                End If
                ' The item's model element is looked up in colTYTG by integer id. With duplicate
                ' ids the last match wins, and with no match eleTmpMy stays Nothing.
                Dim eleTmpMy As Element = Nothing
                For Each ele As Element In colTYTG
                    If ele.Id.IntegerValue = qtOverObj.id Then
                        eleTmpMy = ele
                    End If
                Next
                ' If that element's solid does not intersect curEle, the pieces of the line over
                ' the item's outline are taken. Otherwise the line is split with
                ' GetNotOverObj1Line instead of GetOverObj1Graphy.
                If Not IsSolidIntersect2(eleTmpMy, curEle) Then
                    Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, qtOverObj.obj, overObjAry)
                    '计算重合部分
                    If overObjAry IsNot Nothing Then
                        For Each overObj As CadLib.GraphicsBlock In overObjAry
                            '没有空洞
                            If qtOverObj.holes Is Nothing OrElse qtOverObj.holes.Length = 0 Then
                                '生成结果
                                Dim tmpOverObj As New OverObjClass
                                ' An item without holes passes each piece through unchanged, with
                                ' the item's heights and id and with PRI_5.
                                tmpOverObj.obj = overObj
                                '顶标高
                                tmpOverObj.upHeight = qtOverObj.upHeight
                                '底标高
                                tmpOverObj.downHeight = qtOverObj.downHeight
                                tmpOverObj.priority = levelPrior
                                tmpOverObj.id = qtOverObj.id
                                resultCol.Add(tmpOverObj)
                            Else
                                '计算没有空洞的部分如楼板层线
                                For Each hole As GraphicsBlock In qtOverObj.holes
                                    Dim holeOverAry As GraphicsBlock() = Nothing
                                    ' Each hole is subtracted from the piece separately and every
                                    ' resulting segment is added. An item with two holes therefore
                                    ' contributes two independent sets of segments for the same
                                    ' piece.
                                    Call OverlayClass.GetNotOverObjLine(GraphicsMathLib.PubModule.CadObj, overObj, hole, holeOverAry)
                                    If holeOverAry IsNot Nothing Then
                                        For Each holeOverObj As GraphicsBlock In holeOverAry
                                            '生成结果
                                            Dim tmpOverObj As New OverObjClass
                                            tmpOverObj.obj = holeOverObj
                                            '顶标高
                                            tmpOverObj.upHeight = qtOverObj.upHeight
                                            '底标高
                                            tmpOverObj.downHeight = qtOverObj.downHeight
                                            tmpOverObj.priority = levelPrior
                                            tmpOverObj.id = qtOverObj.id
                                            resultCol.Add(tmpOverObj)
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Else
                    ' Results are built the same way as in the branch above, but starting from the
                    ' GetNotOverObj1Line split of the reference line.
                    Call OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, lineGraphy, qtOverObj.obj, overObjAry)
                    '计算重合部分
                    If overObjAry IsNot Nothing Then
                        For Each overObj As CadLib.GraphicsBlock In overObjAry
                            '没有空洞
                            If qtOverObj.holes Is Nothing OrElse qtOverObj.holes.Length = 0 Then
                                '生成结果
                                Dim tmpOverObj As New OverObjClass
                                tmpOverObj.obj = overObj
                                '顶标高
                                tmpOverObj.upHeight = qtOverObj.upHeight
                                '底标高
                                tmpOverObj.downHeight = qtOverObj.downHeight
                                tmpOverObj.priority = levelPrior
                                tmpOverObj.id = qtOverObj.id
                                resultCol.Add(tmpOverObj)
                            Else
                                '计算没有空洞的部分如楼板层线
                                For Each hole As GraphicsBlock In qtOverObj.holes
                                    Dim holeOverAry As GraphicsBlock() = Nothing
                                    Call OverlayClass.GetNotOverObjLine(GraphicsMathLib.PubModule.CadObj, overObj, hole, holeOverAry)
                                    If holeOverAry IsNot Nothing Then
                                        For Each holeOverObj As GraphicsBlock In holeOverAry
                                            '生成结果
                                            Dim tmpOverObj As New OverObjClass
                                            tmpOverObj.obj = holeOverObj
                                            '顶标高
                                            tmpOverObj.upHeight = qtOverObj.upHeight
                                            '底标高
                                            tmpOverObj.downHeight = qtOverObj.downHeight
                                            tmpOverObj.priority = levelPrior
                                            tmpOverObj.id = qtOverObj.id
                                            resultCol.Add(tmpOverObj)
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If
        '计算相交雨蓬
        If colCrossYP IsNot Nothing AndAlso colCrossYP.Count > 0 Then
            ' Canopies use their absolute top and bottom heights directly, with no thickness
            ' factor and no solid test.
            For Each ypEle As Element In colCrossYP
                Dim ypUpHeight As Integer = 0
                Dim ypDownHeight As Integer = 0
                GetBoardAbsoluteUDHeight(m_doc, ypEle, ypUpHeight, ypDownHeight)
                If IsCross(elevation, distance, ypUpHeight, ypDownHeight, 0) Then
                    '底面的平面面积绘图数据
                    Dim bottomAreaGraphy As GraphicsBlock = GetBoardBottomAreaObj(ypEle)
                    If bottomAreaGraphy IsNot Nothing Then
                        Dim overObjAry As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomAreaGraphy, overObjAry)
                        '计算重合部分
                        If overObjAry IsNot Nothing Then
                            '如果在板内
                            If OverlayClass.IsOverGraphy1(girderAreaGraphy, bottomAreaGraphy) Then
                                ' Filtering mirrors the floor pass: with the girder over the
                                ' canopy, only pieces that overlap the canopy area outside the
                                ' girder are kept.
                                Dim notOverObjAry As UnionBlock() = Nothing
                                OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, bottomAreaGraphy, girderAreaGraphy, notOverObjAry)
                                For Each notOverObj As GraphicsBlock In overObjAry
                                    If notOverObjAry IsNot Nothing Then
                                        Dim bNotIn As Boolean = True
                                        For Each notPart As UnionBlock In notOverObjAry
                                            If OverlayClass.IsOverGraphy(notPart, notOverObj) Then
                                                bNotIn = False
                                                Exit For
                                            End If
                                        Next
                                        If bNotIn Then
                                            Continue For
                                        End If
                                    End If
                                    Dim tmpOverObj As New OverObjClass
                                    tmpOverObj.obj = notOverObj
                                    '顶标高
                                    tmpOverObj.upHeight = ypUpHeight
                                    '底标高
                                    tmpOverObj.downHeight = ypDownHeight
                                    ' Canopy pieces carry PRI_6 and the canopy's id.
                                    tmpOverObj.priority = PRI_6
                                    tmpOverObj.id = ypEle.Id.IntegerValue
                                    resultCol.Add(tmpOverObj)
                                Next
                            Else
                                ' When the girder is not over the canopy, every overlapping piece
                                ' is kept.
                                For Each notOverObj As GraphicsBlock In overObjAry
                                    Dim tmpOverObj As New OverObjClass
                                    tmpOverObj.obj = notOverObj
                                    '顶标高
                                    tmpOverObj.upHeight = ypUpHeight
                                    '底标高
                                    tmpOverObj.downHeight = ypDownHeight
                                    tmpOverObj.priority = PRI_6
                                    tmpOverObj.id = ypEle.Id.IntegerValue
                                    resultCol.Add(tmpOverObj)
                                Next
                            End If

                        End If
                    End If
                End If
            Next
        End If
        '计算有向的部分
        If colYXParam IsNot Nothing AndAlso colYXParam.Count > 0 Then
            ' Directed level lines already carry their own line geometry and heights. Only the
            ' part they share with the reference line, from GetCrossPartObj, is kept, tagged PRI_7
            ' and the owning element's id.
            For Each levelGraphyTmp As LevelLineGraphy In colYXParam
                Dim levelLine As GraphicsBlock = LayerObjectClass.GetCrossPartObj(levelGraphyTmp.lineGraphy, lineGraphy)
                If levelLine IsNot Nothing Then
                    Dim tmpOverObj As New OverObjClass
                    tmpOverObj.obj = levelLine
                    '顶标高
                    tmpOverObj.upHeight = levelGraphyTmp.upheight
                    '底标高
                    tmpOverObj.downHeight = levelGraphyTmp.downheight
                    tmpOverObj.priority = PRI_7
                    tmpOverObj.id = levelGraphyTmp.elem.Id.IntegerValue
                    resultCol.Add(tmpOverObj)
                End If
            Next
        End If
        '计算连接有的部分
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            ' Connected level lines are handled exactly like the directed ones but are tagged
            ' PRI_8.
            For Each levelGraphyTmp As LevelLineGraphy In colLJYParam
                Dim levelLine As GraphicsBlock = LayerObjectClass.GetCrossPartObj(levelGraphyTmp.lineGraphy, lineGraphy)
                If levelLine IsNot Nothing Then
                    Dim tmpOverObj As New OverObjClass
                    tmpOverObj.obj = levelLine
                    '顶标高
                    tmpOverObj.upHeight = levelGraphyTmp.upheight
                    '底标高
                    tmpOverObj.downHeight = levelGraphyTmp.downheight
                    tmpOverObj.priority = PRI_8
                    tmpOverObj.id = levelGraphyTmp.elem.Id.IntegerValue
                    resultCol.Add(tmpOverObj)
                End If
            Next
        End If
        ' Parallel girders contribute the pieces of the reference line over each parallel girder's
        ' outline, tagged PRI_3 with that girder's heights and id.
        If colParallelGirderParam IsNot Nothing AndAlso colParallelGirderParam.Count > 0 Then
            Dim overObjAry As GraphicsBlock() = Nothing
            For Each qtOverObj As OverObjClass In colParallelGirderParam
                ' Entries with no outline, or an id that is DBNull or 0, are skipped.
                If qtOverObj.obj Is Nothing OrElse IsDBNull(qtOverObj.id) OrElse qtOverObj.id = 0 Then
                    Continue For
                End If
                '计算重合部分
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, qtOverObj.obj, overObjAry)
                If overObjAry IsNot Nothing Then
                    '如果在梁内
                    If OverlayClass.IsOverGraphy1(girderAreaGraphy, qtOverObj.obj) Then
                        '获取平行梁与自身相交区域
                        Dim crossObjAry As GraphicsBlock() = Nothing
                        ' crossObjAry is the region shared by the parallel girder and this girder,
                        ' used in the id tie-break below.
                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, qtOverObj.obj, girderAreaGraphy, crossObjAry)
                        For Each overObj As CadLib.GraphicsBlock In overObjAry
                            ' Tie-break between overlapping parallel girders: a piece is checked
                            ' only when the other girder's id is greater than curEle's. It is
                            ' dropped if it lies in the shared region and on the other girder's
                            ' outline. For example, curEle id 100 with a parallel id 205 runs the
                            ' check, while a parallel id of 50 always keeps the piece.
                            If qtOverObj.id > curEle.Id.IntegerValue AndAlso crossObjAry IsNot Nothing Then
                                '判断平行梁是否与自身相交
                                Dim isCrossWithSelf As Boolean = False
                                For Each objLine As GraphicsBlock In crossObjAry
                                    '重合线在相交区域内
                                    If OverlayClass.IsOnObjPath(objLine, overObj) Then
                                        isCrossWithSelf = True
                                        Exit For
                                    End If
                                Next
                                If isCrossWithSelf AndAlso OverlayClass.IsOnObjPath(qtOverObj.obj, overObj) Then
                                    Continue For
                                End If
                            End If
                            '生成结果
                            Dim tmpOverObj As New OverObjClass
                            tmpOverObj.obj = overObj
                            '顶标高
                            tmpOverObj.upHeight = qtOverObj.upHeight
                            '底标高
                            tmpOverObj.downHeight = qtOverObj.downHeight
                            tmpOverObj.priority = PRI_3
                            tmpOverObj.id = qtOverObj.id
                            resultCol.Add(tmpOverObj)
                        Next
                    Else
                        ' When the girder is not over the parallel one, every overlapping piece is
                        ' kept.
                        For Each overObj As CadLib.GraphicsBlock In overObjAry
                            '生成结果
                            Dim tmpOverObj As New OverObjClass
                            tmpOverObj.obj = overObj
                            '顶标高
                            tmpOverObj.upHeight = qtOverObj.upHeight
                            '底标高
                            tmpOverObj.downHeight = qtOverObj.downHeight
                            tmpOverObj.priority = PRI_3
                            tmpOverObj.id = qtOverObj.id
                            resultCol.Add(tmpOverObj)
                        Next
                    End If
                End If
            Next
        End If
        ' Pole, wall and girder areas come last and get PRI_1; their pieces are not filtered
        ' against the girder outline.
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            Dim overObjAry As GraphicsBlock() = Nothing
            For Each qtOverObj As OverObjClass In poleWallGirderAreaParam
                If qtOverObj.obj Is Nothing OrElse IsDBNull(qtOverObj.id) OrElse qtOverObj.id = 0 Then
                    Continue For
                End If
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, qtOverObj.obj, overObjAry)
                If overObjAry IsNot Nothing Then
                    '计算重合部分
                    For Each overObj As CadLib.GraphicsBlock In overObjAry
                        Dim tmpOverObj As New OverObjClass
                        tmpOverObj.obj = overObj
                        '顶标高
                        tmpOverObj.upHeight = qtOverObj.upHeight
                        '底标高
                        tmpOverObj.downHeight = qtOverObj.downHeight
                        tmpOverObj.priority = PRI_1
                        tmpOverObj.id = qtOverObj.id
                        resultCol.Add(tmpOverObj)
                    Next
                End If
            Next
        End If
        ' Results are in pass order (floors, landings, same-layer items, canopies, directed,
        ' connected, parallel girders, then pole/wall areas) and are not sorted by priority.
        Return resultCol
    End Function

#End Region
End Class
