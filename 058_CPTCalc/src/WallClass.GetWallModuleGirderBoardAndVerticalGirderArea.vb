' Works out, for one wall module, the areas of the crossing elements. Panels, girders, 阳线 and LJY
' items, and priority-3 items go into one set of totals. Girders whose line graphic is missing or
' not parallel to the wall side line go into a separate total. Both public methods follow the same
' path: read the wall's absolute up/down heights, build level-line graphics with
' GetLevelLineGraphy, group them with OrderAreaGraphysByElevation1, reduce each group with
' GetOrderObjParamWithoutRepeat, and keep only items whose height span passes IsCross. Each kept
' item adds its CalcLen length times a per-item factor to a ByRef total and records its element id
' in a keyed collection, so totals start from whatever the caller passes in and id collections
' must already exist. The private helper overlays crossing poles on an elevator-door line and
' returns the pieces, with crossing wall parameters, as priority-1 OverObjClass entries.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 获取模块梁板面积根据coded实体
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="isContainVerticalGirder">是否包含立板</param>
    ''' <param name="isUltra">是否超610分模块</param>
    ''' <param name="ultraCondition">超高条件</param>
    ''' <param name="wallSideLineObj">墙侧边线,垂直面板只取此剖面线作为平行视线</param>
    ''' <param name="xs">偏距</param>
    ''' <param name="colCrossGirder">相交梁</param>
    ''' <param name="colCrossFloor">相交楼板</param>
    ''' <param name="colYXParam">阳线参数集合</param>
    ''' <param name="colLJYParam">搁置边参数集合</param>
    ''' <param name="poleWallGirderLineParam">墙中梁线集合(不包含修正座标)</param>
    ''' <param name="girderArea">梁面积</param>
    ''' <param name="boardArea">面板面积</param>
    ''' <param name="yxArea">阳线面积</param>
    ''' <param name="ljyArea">搁置边面积</param>
    ''' <param name="col3DCheckId">3D检查Id集合</param>
    ''' <param name="colGirder3DCheckId">梁3D检查Id集合</param>
    Public Sub GetWallModuleGirderBoardAreaByEntity(ByVal wall As Autodesk.Revit.DB.Element, ByVal isContainVerticalGirder As Boolean, ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal wallSideLineObj As GraphicsBlock, ByVal xs As Double, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByRef rfqGirderArea As Double, ByVal colCrossFloor As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal poleWallGirderLineParam As Collection, ByRef girderArea As Double, ByRef boardArea As Double, ByRef yxArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection, ByRef colGirder3DCheckId As Collection)

        ' AndAlso binds tighter than OrElse, so each Nothing test guards its own Count. With every
        ' input Nothing or empty, all ByRef totals and id collections stay exactly as passed in.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 OrElse
           Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0 OrElse
           Not colYXParam Is Nothing AndAlso colYXParam.Count <> 0 OrElse
           Not colLJYParam Is Nothing AndAlso colLJYParam.Count <> 0 OrElse colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count <> 0 Then '存在墙中梁板的情况下添加墙中梁板信息


            '获得模块最高点
            Dim wallHeight1 As Double = 0
            Dim wallHeight2 As Double = 0
            ' wallHeight1 acts as the module's top and wallHeight2 as its bottom (the ultra branch
            ' compares the top against bottom plus ultraCondition), and both bound every IsCross
            ' test below.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallHeight1, wallHeight2)
            '总坐标超过610分模块
            If isUltra Then
                ' Example: wallHeight1 = 5000, wallHeight2 = 1000 and ultraCondition = 3000 give
                ' 5000 > 4000, so the range used below becomes 4000..5000. With wallHeight1 = 3500
                ' the test fails and the method returns.
                If wallHeight1 > wallHeight2 + ultraCondition Then
                    wallHeight2 = wallHeight2 + ultraCondition
                Else
                    ' Returning here adds nothing: a module no taller than ultraCondition has no
                    ' part above the split.
                    Exit Sub
                End If
            End If

            '创建排除项目的集合
            Dim colExclude As Collection = New Collection
            colExclude.Add(PropName.isPFGB, PropName.isPFGB)
            colExclude.Add(PropName.isNotPartGB, PropName.isNotPartGB)
            colExclude.Add(PropName.isLouTi, PropName.isLouTi)
            colExclude.Add(PropName.isGuaDian, PropName.isGuaDian)
            colExclude.Add(PropName.isLight, PropName.isLight)
            colExclude.Add(PropName.IsBoard2D, PropName.IsBoard2D)
            colExclude.Add(PropName.IsSpiralStair, PropName.IsSpiralStair)
            '阳线
            colExclude.Add(PropName.isTopYangXian, PropName.isTopYangXian)
            colExclude.Add(PropName.isDownYangXian, PropName.isDownYangXian)
            colExclude.Add(PropName.isLoundingYangXian, PropName.isLoundingYangXian)
            colExclude.Add(PropName.isBottomYangXian, PropName.isBottomYangXian)

            '包含的项目 梁(主梁和搁置梁)
            Dim colInclude As Collection = New Collection
            colInclude.Add(PropName.isMainLiang, PropName.isMainLiang)
            colInclude.Add(PropName.isLiang, PropName.isLiang)
            colInclude.Add(PropName.isGeZhi, PropName.isGeZhi)
            colInclude.Add(PropName.isGeZhiLiang, PropName.isGeZhiLiang)

            Dim colLevelLineGraphy As Collection = Nothing '警戒线信息集合
            ' GetLevelLineGraphy returns the main set and also fills colLevelLineGraphy through a
            ' ByRef argument. The main set adds to the totals, and the second set, handled
            ' afterwards, only subtracts panel area.
            Dim levelLineGraphyClass As Collection = GetLevelLineGraphy(wall, isContainVerticalGirder, False, xs, wallSideLineObj, poleWallGirderLineParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, colYXParam, colLJYParam, colLevelLineGraphy)
            ' The result is a collection of collections, walked group by group; a Nothing result
            ' skips the whole first pass.
            Dim levelLineGraphyOrder As Collection = OrderAreaGraphysByElevation1(levelLineGraphyClass)
            If Not levelLineGraphyOrder Is Nothing Then

                For Each col As Collection In levelLineGraphyOrder

                    ' Count is used as a Boolean, so only empty groups are skipped.
                    If col.Count Then

                        Dim colParam As Collection = Nothing
                        '获得最顶的参数集合
                        GetOrderObjParamWithoutRepeat(wallSideLineObj, col, colParam)
                        If Not colParam Is Nothing AndAlso colParam.Count > 0 Then
                            For Each item As OverObjClass In colParam

                                ' The integer id is used as a Boolean, so a zero id is skipped.
                                ' Nonzero ids are resolved through m_doc, not through
                                ' wall.Document.
                                If item.id Then
                                    Dim compclsName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(item.id)), m_doc, PropName.Str_Class)
                                    ' judgeVertical starts at zero and is handed to IsCross, and
                                    ' whatever it holds afterwards multiplies the item's length.
                                    ' An item left at zero adds nothing even when it crosses.
                                    Dim judgeVertical As Integer = 0
                                    If IsCross(wallHeight1, wallHeight2, item.upHeight, item.downHeight, judgeVertical) Then '高度在模块范围内
                                        ' The branches are tested in order and each item lands in
                                        ' at most one total. The priority test comes last, so an
                                        ' element whose class name matches an earlier branch is
                                        ' never counted in rfqGirderArea.
                                        If compclsName = "面板" Then
                                            If Math.Abs(item.upHeight - item.downHeight) > 1000 Then '如果超过10厘米，使用面板ply
                                                ' For tall panel pieces the IsCross factor is
                                                ' replaced by the panel's ply from its type. For
                                                ' example, upHeight 5000 and downHeight 3000 give a
                                                ' span of 2000, so ply is used, while a span of 800
                                                ' keeps the IsCross value.
                                                judgeVertical = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(item.id)))
                                            End If
                                            boardArea += item.obj.CalcLen() * judgeVertical
                                            ' The id string is the Collection key. Checking
                                            ' Contains first stops an element that appears in
                                            ' several groups from raising a duplicate-key error,
                                            ' while its area is still added each time it appears.
                                            If Not col3DCheckId.Contains(item.id.ToString) Then
                                                col3DCheckId.Add(item.id, item.id.ToString)
                                            End If
                                        ElseIf compclsName = PropName.isMainLiang OrElse compclsName = PropName.isLiang OrElse compclsName = PropName.isGeZhi OrElse compclsName = PropName.isGeZhiLiang Then


                                            ' Girder classes keep their ids in colGirder3DCheckId
                                            ' rather than col3DCheckId, so callers can check
                                            ' girders apart from the other elements.
                                            girderArea += item.obj.CalcLen() * judgeVertical
                                            If Not colGirder3DCheckId.Contains(item.id.ToString) Then
                                                colGirder3DCheckId.Add(item.id, item.id.ToString)
                                            End If
                                        ElseIf compclsName = "阳线" Then

                                            ' 阳线 and LJY items share col3DCheckId with panels and
                                            ' RFQ items.
                                            yxArea += item.obj.CalcLen() * judgeVertical
                                            If Not col3DCheckId.Contains(item.id.ToString) Then
                                                col3DCheckId.Add(item.id, item.id.ToString)
                                            End If
                                        ElseIf compclsName = PropName.isLJY Then
                                            ljyArea += item.obj.CalcLen() * judgeVertical
                                            If Not col3DCheckId.Contains(item.id.ToString) Then
                                                col3DCheckId.Add(item.id, item.id.ToString)
                                            End If
                                        ElseIf item.priority = 3 Then  '读取梁
                                            ' Reached only by items whose class name matched none
                                            ' of the branches above but whose priority is 3.
                                            rfqGirderArea += item.obj.CalcLen() * judgeVertical
                                            If Not col3DCheckId.Contains(item.id.ToString) Then
                                                col3DCheckId.Add(item.id, item.id.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                Next
            End If

            ' Second pass over the set filled through colLevelLineGraphy. It uses the same
            ' grouping, reduction and IsCross filter, but only panels are handled and their area
            ' is subtracted, so boardArea can end below what the first pass added.
            Dim colLevelLineGraphyOrder As Collection = OrderAreaGraphysByElevation1(colLevelLineGraphy)
            If Not colLevelLineGraphyOrder Is Nothing Then

                For Each col As Collection In colLevelLineGraphyOrder

                    If col.Count Then

                        Dim colParam As Collection = Nothing
                        '获得最顶的参数集合
                        GetOrderObjParamWithoutRepeat(wallSideLineObj, col, colParam)
                        If Not colParam Is Nothing AndAlso colParam.Count > 0 Then
                            For Each item As OverObjClass In colParam

                                If item.id Then
                                    Dim compclsName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(item.id)), m_doc, PropName.Str_Class)
                                    Dim judgeVertical As Integer = 0
                                    If IsCross(wallHeight1, wallHeight2, item.upHeight, item.downHeight, judgeVertical) Then '高度在模块范围内
                                        If compclsName = "面板" Then
                                            ' Same ply substitution as the first pass, so a panel
                                            ' piece found in both sets with the same heights
                                            ' cancels out exactly.
                                            If Math.Abs(item.upHeight - item.downHeight) > 1000 Then '如果超过10厘米，使用面板ply
                                                judgeVertical = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(item.id)))
                                            End If
                                            ' No ids are recorded in this pass; a panel seen only
                                            ' here still reduces boardArea without entering
                                            ' col3DCheckId.
                                            boardArea -= item.obj.CalcLen() * judgeVertical
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' 获取模块垂直梁面积根据coded实体
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="wallSideLineObj">墙侧边线,垂直面板只取此剖面线作为平行视线</param>
    ''' <param name="xs">偏距</param>
    ''' <param name="colCrossGirder">相交梁</param>
    ''' <param name="poleWallGirderLineParam">墙中梁线集合(不包含修正座标)</param>
    ''' <param name="verticalGirderArea">梁面积</param>
    Public Sub GetWallModuleVerticalGirderAreaByEntity(ByVal wall As Autodesk.Revit.DB.Element, ByVal wallSideLineObj As GraphicsBlock, ByVal xs As Double, ByVal colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), ByRef verticalRFQGirderArea As Double, ByVal poleWallGirderLineParam As Collection, ByRef verticalGirderArea As Double, ByRef col3DCheckId As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossYZB As Collection, ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection)
        ' Only the girder inputs gate this method. There is no isUltra split, so the wall's full
        ' height range is used.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 _
            OrElse colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count <> 0 Then '存在墙中梁板的情况下添加墙中梁板信息

            '获得模块最高点
            Dim wallHeight1 As Double = 0
            Dim wallHeight2 As Double = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallHeight1, wallHeight2)
            '创建排除项目的集合
            Dim colExclude As Collection = New Collection
            colExclude.Add(PropName.isPFGB, PropName.isPFGB)
            colExclude.Add(PropName.isNotPartGB, PropName.isNotPartGB)
            colExclude.Add(PropName.isLouTi, PropName.isLouTi)
            colExclude.Add(PropName.isGuaDian, PropName.isGuaDian)
            colExclude.Add(PropName.isLight, PropName.isLight)
            colExclude.Add(PropName.IsBoard2D, PropName.IsBoard2D)
            colExclude.Add(PropName.IsSpiralStair, PropName.IsSpiralStair)
            '阳线
            colExclude.Add(PropName.isTopYangXian, PropName.isTopYangXian)
            colExclude.Add(PropName.isDownYangXian, PropName.isDownYangXian)
            colExclude.Add(PropName.isLoundingYangXian, PropName.isLoundingYangXian)
            colExclude.Add(PropName.isBottomYangXian, PropName.isBottomYangXian)

            Dim colLevelLineGraphy As Collection = Nothing '警戒线信息集合
            ' Vertical girders are always requested (True), the floor and the two parameter
            ' collections are passed as Nothing, and the four colCrossYZ collections are handed on
            ' to GetLevelLineGraphy.
            Dim levelLineGraphyClass As Collection = GetLevelLineGraphy(wall, True, False, xs, wallSideLineObj, poleWallGirderLineParam, colCrossGirder, colCrossRFQGirder, Nothing, Nothing, colLevelLineGraphy, colCrossYZQ, colCrossYZB, colCrossYZZ, colCrossYZL)
            Dim levelLineGraphyOrder As Collection = OrderAreaGraphysByElevation1(levelLineGraphyClass)
            If Not levelLineGraphyOrder Is Nothing Then

                For Each col As Collection In levelLineGraphyOrder

                    If col.Count Then

                        Dim colParam As Collection = Nothing
                        '获得最顶的参数集合
                        GetOrderObjParamWithoutRepeat(wallSideLineObj, col, colParam)

                        If Not colParam Is Nothing AndAlso colParam.Count > 0 Then
                            For Each item As OverObjClass In colParam

                                ' Items whose obj is Nothing are also skipped here, because
                                ' CalcLen is called on obj below.
                                If item.id AndAlso Not item.obj Is Nothing Then
                                    Dim compclsName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(item.id)), m_doc, PropName.Str_Class)
                                    Dim judgeVertical As Integer = 0
                                    If IsCross(wallHeight1, wallHeight2, item.upHeight, item.downHeight, judgeVertical) Then '高度在模块范围内
                                        ' Only the four girder class names count here; panels, 阳线
                                        ' and other classes in the set are ignored.
                                        If compclsName = PropName.isMainLiang OrElse compclsName = PropName.isLiang OrElse compclsName = PropName.isGeZhi OrElse compclsName = PropName.isGeZhiLiang Then
                                            ' The girder's own line graphic is read from the
                                            ' element and compared with wallSideLineObj. A girder
                                            ' with no line graphic is treated as not parallel and
                                            ' is counted.
                                            Dim crossWallGraphics As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, m_doc.GetElement(New ElementId(item.id)))
                                            If crossWallGraphics Is Nothing OrElse Not LayerObjectClass.IsParallelObj(crossWallGraphics, wallSideLineObj) Then '不是平行
                                                verticalGirderArea += item.obj.CalcLen() * judgeVertical
                                                ' Ids share col3DCheckId, so a girder already
                                                ' recorded by the area method is not added twice
                                                ' when the same collection is passed to both.
                                                If Not col3DCheckId.Contains(item.id.ToString) Then
                                                    col3DCheckId.Add(item.id, item.id.ToString)
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                        End If
                    End If

                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' 获得相交电梯门口信息
    ''' </summary>
    ''' <param name="wall">钢筋墙</param>
    ''' <param name="dtLine">电梯门口线</param>
    ''' <param name="colCrossPole">钢筋墙相交的柱子</param>
    ''' <param name="colCrossWallParam"></param>
    ''' <param name="overLineLevelGraphy"></param>
    Private Sub GetDTPoleLineGraphyParam(ByVal wall As Autodesk.Revit.DB.Element, ByVal dtLine As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossWallParam As Collection, ByRef overLineLevelGraphy As Collection)
        ' Needs dtLine and at least one non-empty input collection. Otherwise overLineLevelGraphy
        ' is left untouched and may stay Nothing.
        If (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 OrElse Not colCrossWallParam Is Nothing AndAlso colCrossWallParam.Count <> 0) AndAlso Not dtLine Is Nothing Then

            ' An existing collection is appended to rather than replaced, so repeated calls
            ' accumulate entries.
            If overLineLevelGraphy Is Nothing Then
                overLineLevelGraphy = New Collection
            End If

            Dim wallHeight1 As Double = 0
            Dim wallHeight2 As Double = 0

            ' The wall's height range is used only to filter poles; wall parameters below are not
            ' tested against it.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallHeight1, wallHeight2)
            Dim poleUpHeight As Double = 0
            Dim poleDownHeight As Double = 0

            Dim areaGraphy As GraphicsBlock = Nothing
            Dim colJzxGraphy As Collection = New Collection

            Dim colOv As CadLib.GraphicsBlock() = Nothing

            '获取柱图元

            If Not colCrossPole Is Nothing Then
            For Each item As Autodesk.Revit.DB.Element In colCrossPole
                '获得柱高度
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, item, poleUpHeight, poleDownHeight)
                ' This four-argument IsCross overload only tests whether the pole's height span
                ' overlaps the wall's; poles outside the range are skipped.
                Dim zSection = IsCross(wallHeight1, wallHeight2, poleUpHeight, poleDownHeight)
                If zSection Then
                    ' areaGraphy is filled by reference with the pole's area graphic; a Nothing
                    ' result skips the overlay.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, item, areaGraphy)

                    If Not areaGraphy Is Nothing Then


                        ' The door line is overlaid on the pole's area graphic and the resulting
                        ' pieces come back in colOv. Each piece becomes one entry carrying the
                        ' whole pole's heights and id.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, dtLine, areaGraphy, colOv)


                        If Not colOv Is Nothing Then
                            For Each gb As GraphicsBlock In colOv
                                Dim objperamTem As New OverObjClass
                                objperamTem.obj = gb
                                objperamTem.upHeight = poleUpHeight
                                objperamTem.downHeight = poleDownHeight
                                objperamTem.id = item.Id.IntegerValue
                                ' Pole pieces and wall parameters both get priority 1, below the
                                ' priority 3 that the area method reads as RFQ girder.
                                objperamTem.priority = 1
                                overLineLevelGraphy.Add(objperamTem)
                            Next

                        End If
                    End If
                End If
            Next
            End If

            If Not colCrossWallParam Is Nothing Then
            ' Each wall parameter is copied as it is, with its own line graphic and heights, and
            ' without an overlay against dtLine.
            For Each param As LevelLineGraphy In colCrossWallParam
                Dim objperamTem As New OverObjClass
                objperamTem.obj = param.lineGraphy
                objperamTem.upHeight = param.upheight
                objperamTem.downHeight = param.downheight
                objperamTem.id = param.elem.Id.IntegerValue
                objperamTem.priority = 1
                overLineLevelGraphy.Add(objperamTem)
            Next
            End If

        End If

    End Sub

End Class
