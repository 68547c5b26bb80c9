' Computes two quantities for the elements this class measures and returns them to its caller.
' GetBoardOverAreaByEntity takes a board, finds crossing pieces above it, and adds their area and
' volume. It then takes crossing pieces below it and subtracts theirs, giving a net area and a
' ByRef volume. GetMouldAarea splits a module solid against eleven groups of crossing elements and
' flattens each face of the solid into 2D graphics. It then adds the overlapped area per group
' into an MTJJYModuleInfo. Both methods record the ids of contributing elements in col3DCheckId,
' keyed by the id's text, so each id appears once.
Imports Autodesk.Revit.DB
Imports System.Math
Imports ProjectXmlAndImge

Imports CptLib
Imports ElevationLib
Imports CadLib

Partial Public Class MTJJYClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Read by GetMouldAarea's early-exit test together with the other element collections of the
    ''' class.
    ''' </summary>
    Private colTwall As Collection '墙
    ''' <summary>
    ''' Also read only by that early-exit test in this file; if it and every other listed collection
    ''' are empty, GetMouldAarea returns an empty result.
    ''' </summary>
    Private colQPole As Collection '砖柱
    ''' <summary>
    ''' 根据实体计算板超垫平层的工程量
    ''' </summary>
    Private Function GetBoardOverAreaByEntity(ByVal board As Autodesk.Revit.DB.Element, ByVal boardAreaGraphy As CadLib.GraphicsBlock,
                                              ByVal colCrossFloor As Collection, ByVal twallParam As Collection,
                                              ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                              ByRef boardVol As Double, ByRef col3DCheckId As Collection) As Double
        ' With no crossing floors the result is 0 and boardVol is left exactly as the caller
        ' passed it, because it is only reset in the other branch.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            GetBoardOverAreaByEntity = 0
        Else
            ' totalBoardAre collects the net area; boardVol is reset so the caller's old value
            ' never leaks into the volume sum.
            Dim totalBoardAre As Double = 0
            boardVol = 0
            '计算扣减要素
            Dim boardUpHeight As Double = 0
            Dim boardDownHeight As Double = 0
            ' Fills the board's absolute top and bottom heights through its ByRef arguments; every
            ' height comparison below uses these two values.
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, boardUpHeight, boardDownHeight)
            ' In ultra mode a board whose top is at or below zcDownHeight + ultraCondition yields
            ' 0 with boardVol still 0, e.g. zcDownHeight 0, ultraCondition 300, top 250 gives 250
            ' <= 300, so 0.
            If isUltra AndAlso boardUpHeight <= zcDownHeight + ultraCondition Then
                GetBoardOverAreaByEntity = 0
                Exit Function
            End If

            '定义扣减淹没对象
            Dim colExceptFromFloorDownOver As New Collection '板上算上
            ' Each entry uses the same looked-up string as value and key, so
            ' GetOverObjWithoutRepeat can test membership by key; this set goes to both passes.
            colExceptFromFloorDownOver.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850))
            colExceptFromFloorDownOver.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334))
            colExceptFromFloorDownOver.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860))

            ' Passed to both passes, like the set above.
            Dim colExceptFromFloorDown As New Collection '板下算一半
            colExceptFromFloorDown.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468))
            colExceptFromFloorDown.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478))

            ' Passed only to the upper pass; the lower pass calls the shorter overload without it.
            Dim colExceptFromFloorDownSame As New Collection '板下同标高
            colExceptFromFloorDownSame.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206))
            colExceptFromFloorDownSame.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780))
            colExceptFromFloorDownSame.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788))
            colExceptFromFloorDownSame.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798))
            colExceptFromFloorDownSame.Add(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6806), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6806))


            Dim colTestFromDown As Collection = Nothing '下部相交板
            ' Returns the graphics for the upper pass and, through the ByRef colTestFromDown, the
            ' graphics that drive the second, subtracting pass below.
            Dim colLevelAreaGraphy As Collection = GetLevelAreaGraphy(board, 1, boardAreaGraphy, twallParam, colCrossFloor, colTestFromDown)
            If Not colLevelAreaGraphy Is Nothing AndAlso colLevelAreaGraphy.Count > 0 Then
                ' The board itself, wrapped with its own graphic, heights and id, is the object
                ' the scanned pieces are resolved against.
                Dim orginObj As New OverObjClass
                orginObj.obj = boardAreaGraphy
                orginObj.upHeight = boardUpHeight
                orginObj.downHeight = boardDownHeight
                orginObj.id = board.Id.IntegerValue
                Dim levelAreaGraphy As LevelAreaGraphy
                Dim colScanCrossObjArea As New Collection '上部相交修正部分板
                For Each levelAreaGraphy In colLevelAreaGraphy
                    Dim tempObj As New OverObjClass
                    tempObj.obj = levelAreaGraphy.areaGraphy
                    tempObj.upHeight = levelAreaGraphy.upheight
                    tempObj.downHeight = levelAreaGraphy.downheight
                    ' Entries with no element get id 0; they still take part in overlap resolution
                    ' but are dropped later by the id <> 0 test.
                    If levelAreaGraphy.elem Is Nothing Then
                        tempObj.id = 0
                    Else
                        tempObj.id = levelAreaGraphy.elem.Id.IntegerValue
                    End If
                    colScanCrossObjArea.Add(tempObj)
                Next
                Dim colOverObj As Collection = Nothing
                ' Receives the board, the three key sets and the scanned pieces, and fills
                ' colOverObj with the resulting pieces, each carrying the id and heights of its
                ' source.
                GetOverObjWithoutRepeat(orginObj,
                                        colExceptFromFloorDownOver, colExceptFromFloorDown, colExceptFromFloorDownSame,
                                        Nothing, Nothing, colScanCrossObjArea, colOverObj)

                If Not colOverObj Is Nothing AndAlso colOverObj.Count > 0 Then
                    Dim overObj As OverObjClass
                    For i As Integer = 1 To colOverObj.Count
                        overObj = colOverObj(i)
                        ' Pieces with id 0 add nothing and are not recorded in col3DCheckId.
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim curOverHeight As Integer = 0
                            ' IsCross compares the board's height range with the piece's; its
                            ' ByRef output is used below as the thickness multiplied into the
                            ' volume.
                            Dim bCross As Boolean = IsCross(boardUpHeight, boardDownHeight, overObj.upHeight, overObj.downHeight, curOverHeight)
                            ' A piece that only touches the board from below also counts, e.g.
                            ' board bottom 3000 and piece top 3000.00000 pass the 0.00001 test
                            ' even when IsCross is false.
                            If bCross OrElse Abs(boardDownHeight - overObj.upHeight) < 0.00001 Then
                                ' Only pieces of one component class add area or volume; pieces of
                                ' other classes that pass the height test are still recorded at
                                ' the id step below.
                                If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326)) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                                    ' For a piece taller than 1000 the type thickness replaces the
                                    ' IsCross result, e.g. a span of 1200 uses GetBoardPlyByType
                                    ' instead.
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        curOverHeight = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' Volume is the piece's graphic area times the chosen
                                    ' thickness, added whether or not its area counts below.
                                    boardVol += overObj.obj.CalcArea * curOverHeight
                                    ' Area counts only when the piece's bottom is at or below the
                                    ' board's bottom.
                                    If overObj.downHeight <= boardDownHeight Then
                                        totalBoardAre += overObj.obj.CalcArea
                                    End If
                                End If
                                ' Checked first because adding an existing key to a Collection
                                ' raises an error.
                                If col3DCheckId.Contains(overObj.id.ToString) = False Then
                                    col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Second pass: pieces from below are resolved the same way, and their area and volume
            ' are subtracted.
            If Not colTestFromDown Is Nothing AndAlso colTestFromDown.Count > 0 Then
                Dim orginObj As New OverObjClass
                orginObj.obj = boardAreaGraphy
                orginObj.upHeight = boardUpHeight
                orginObj.downHeight = boardDownHeight
                orginObj.id = board.Id.IntegerValue
                Dim levelAreaGraphy As LevelAreaGraphy
                Dim colScanCrossObjArea As New Collection '下部相交修正部分板
                For Each levelAreaGraphy In colTestFromDown
                    Dim tempObj As New OverObjClass
                    tempObj.obj = levelAreaGraphy.areaGraphy
                    tempObj.upHeight = levelAreaGraphy.upheight
                    tempObj.downHeight = levelAreaGraphy.downheight
                    tempObj.id = levelAreaGraphy.elem.Id.IntegerValue
                    colScanCrossObjArea.Add(tempObj)
                Next

                Dim colOverObj As Collection = Nothing
                ' This overload receives only the first two key sets, not the same-level set.
                GetOverObjWithoutRepeat(orginObj,
                                        colExceptFromFloorDownOver, colExceptFromFloorDown, colScanCrossObjArea, colOverObj)
                If Not colOverObj Is Nothing AndAlso colOverObj.Count > 0 Then
                    Dim overObj As OverObjClass
                    For i As Integer = 1 To colOverObj.Count
                        overObj = colOverObj(i)
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            ' Here the class test comes before IsCross, only a true crossing
                            ' subtracts (the touching case of the upper pass does not), and no ids
                            ' are recorded.
                            If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326)) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                                Dim curOverHeight As Integer = 0
                                Dim bCross As Boolean = IsCross(boardUpHeight, boardDownHeight, overObj.upHeight, overObj.downHeight, curOverHeight)
                                If bCross Then
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        curOverHeight = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                    End If
                                    ' The same thickness rule as the upper pass, with the sign
                                    ' reversed.
                                    boardVol -= overObj.obj.CalcArea * curOverHeight
                                    If overObj.downHeight <= boardDownHeight Then
                                        totalBoardAre -= overObj.obj.CalcArea
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Net area: upper additions minus lower subtractions.
            GetBoardOverAreaByEntity = totalBoardAre
        End If
    End Function

    ''' <summary>
    ''' 获取模内置空心砖柱的面积
    ''' </summary>
    ''' <param name="curSolid">当前计算模块的实体</param>
    ''' <returns>模内置空心砖柱的面积</returns>
    Private Function GetMouldAarea(ByVal curSolid As Autodesk.Revit.DB.Solid,
                                   ByVal colCrossKPole As Collection, ByVal colCrossQPole As Collection,
                                   ByVal colCrossTwall As Collection, ByVal colCrossLL As Collection,
                                   ByVal colCrossJCL As Collection, ByVal colCrossJSJ As Collection,
                                   ByVal colCrossMTJ As Collection, ByVal colCrossZD As Collection,
                                   ByVal colCrossBoard As Collection, ByVal colCrossDLJC As Collection,
                                   ByVal colCrossGirder As Collection,
                                   ByRef col3DCheckId As Collection, ByVal calcItem As String) As MTJJYModuleInfo
        ' Returned unchanged when nothing is found, so callers always receive an instance.
        Dim result As New MTJJYModuleInfo
        ' The early exit tests the class's own collections, not the colCross parameters, and
        ' returns the new result without touching col3DCheckId.
        If (colQPole Is Nothing OrElse colQPole.Count = 0) AndAlso
            (colTwall Is Nothing OrElse colTwall.Count = 0) AndAlso
            (colKPole Is Nothing OrElse colKPole.Count = 0) AndAlso
            (colLGirder Is Nothing OrElse colLGirder.Count = 0) AndAlso
            (colJCL Is Nothing OrElse colJCL.Count = 0) AndAlso
            (colJSJ Is Nothing OrElse colJSJ.Count = 0) AndAlso
            (colMTJ Is Nothing OrElse colMTJ.Count = 0) AndAlso
            (colZD Is Nothing OrElse colZD.Count = 0) AndAlso
            (colDLJC Is Nothing OrElse colDLJC.Count = 0) AndAlso
            (colGirder Is Nothing OrElse colGirder.Count = 0) AndAlso
            (colFloor Is Nothing OrElse colFloor.Count = 0) Then GetMouldAarea = result : Exit Function
        ' Same Solid reference as curSolid; every group is split against this one solid.
        Dim moduleCutSolid As Autodesk.Revit.DB.Solid = curSolid
        ' Shared by every GetInterAndDiffSolid call and handed to AddErrorInfo once all faces are
        ' done.
        Dim tempCheckColl As New Collection '记录布尔后的临时实体
        '门头线
        Dim colInterMtj As New List(Of CptLib.SolidInfo)
        Dim colOtherMtj As New List(Of CptLib.SolidInfo)
        ' Each call fills an intersecting list and an other list for one group; both lists are
        ' later given to GetAreaGraphyParam for that group.
        GetInterAndDiffSolid(moduleCutSolid, colCrossMTJ, colInterMtj, colOtherMtj, tempCheckColl, False)

        Dim colInterJclWall As New List(Of CptLib.SolidInfo)
        Dim colOtherJclWall As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossJCL, colInterJclWall, colOtherJclWall, tempCheckColl, False)

        Dim colInterDLJC As New List(Of CptLib.SolidInfo)
        Dim colOtherDLJC As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossDLJC, colInterDLJC, colOtherDLJC, tempCheckColl, False)

        Dim colInterKPole As New List(Of CptLib.SolidInfo)
        Dim colOtherKPole As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossKPole, colInterKPole, colOtherKPole, tempCheckColl, False)
        '查找所有构造柱

        Dim colInterQPole As New List(Of CptLib.SolidInfo)
        Dim colOtherQPole As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossQPole, colInterQPole, colOtherQPole, tempCheckColl, False)
        '查找去掉构造柱的砖柱实体

        Dim colInterCrossT As New List(Of CptLib.SolidInfo)
        Dim colOtherCrossT As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossTwall, colInterCrossT, colOtherCrossT, tempCheckColl, False)
        '相交T型墙
        Dim colInterGl As New List(Of CptLib.SolidInfo)
        Dim colOtherGl As New List(Of CptLib.SolidInfo)
        ' colCrossGirder feeds priority 8 and colCrossLL feeds priority 9 below, so the two are
        ' not interchangeable.
        GetInterAndDiffSolid(moduleCutSolid, colCrossGirder, colInterGl, colOtherGl, tempCheckColl, False)
        Dim colInterLGirder As New List(Of CptLib.SolidInfo)
        Dim colOtherLGirder As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossLL, colInterLGirder, colOtherLGirder, tempCheckColl, False)
        '相交梁
        Dim colInterZd As New List(Of CptLib.SolidInfo)
        Dim colOtherZd As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossZD, colInterZd, colOtherZd, tempCheckColl, False)
        '相交坡面找平层
        Dim colInterJsj As New List(Of CptLib.SolidInfo)
        Dim colOtherJsj As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossJSJ, colInterJsj, colOtherJsj, tempCheckColl, False)
        Dim colInterBoard As New List(Of CptLib.SolidInfo)
        Dim colOtherBoard As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(moduleCutSolid, colCrossBoard, colInterBoard, colOtherBoard, tempCheckColl, False)

        '计算区域
        Dim geom3DParam As Autodesk.Revit.DB.Line = Nothing
        Dim geom3DOrg As Autodesk.Revit.DB.Line = Nothing
        Dim originPt As Autodesk.Revit.DB.XYZ = Nothing
        Dim vectorX As Autodesk.Revit.DB.XYZ = Nothing
        Dim vectorY As Autodesk.Revit.DB.XYZ = Nothing
        ' xRef and yRef are never assigned in this method, so axisInfo always gets 0 for both.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        Dim axisInfo As New MTJClass.AxisInformation
        For Each face As Autodesk.Revit.DB.Face In curSolid.Faces
            Dim bIsHz As Boolean = False
            ' A face is horizontal when the Z of its normal at the UV midpoint is within PRECISION
            ' of +1 or -1, e.g. a bottom face with normal (0,0,-1).
            If Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - -1) < PRECISION Then
                bIsHz = True
            End If
            ' Faces for which no local coordinate system is found are skipped entirely and add
            ' nothing.
            If CalcGeometry3D.GetRelativeCoordinate(face, geom3DParam, geom3DOrg, originPt, vectorX, vectorY, xyzRef) Then
                axisInfo.axisX = geom3DParam
                axisInfo.axisY = geom3DOrg
                axisInfo.originPt = originPt
                axisInfo.vectorX = vectorX
                axisInfo.vectorY = vectorY
                axisInfo.yRef = yRef
                axisInfo.xRef = xRef
                axisInfo.xyzRef = xyzRef

                Dim transformParam() As GraphicsWithHole = Nothing
                ' Horizontal faces are transformed directly; other faces go through axisInfo so
                ' they are flattened in their own plane.
                If bIsHz Then
                    CalcTransform.TransformFaceToAreaGraphy(face, transformParam)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(face, axisInfo, transformParam)
                End If

                If Not transformParam Is Nothing Then
                    For Each curParam As GraphicsWithHole In transformParam
                        ' Starts as Nothing and collects the overlap pieces from all eleven calls,
                        ' each tagged with the integer passed, which later selects the result
                        ' field.
                        Dim colReviseOverObj As List(Of BasicOverObjClass1) = Nothing
                        '门头线
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherMtj, colInterMtj,
                                           axisInfo, 1, colReviseOverObj)
                        '地梁基础
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherDLJC, colInterDLJC,
                                           axisInfo, 2, colReviseOverObj)
                        '坡面找平层
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherZd, colInterZd,
                                           axisInfo, 3, colReviseOverObj)
                        '挑板/挑檐 台阶底部
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherJclWall, colInterJclWall,
                                           axisInfo, 4, colReviseOverObj)
                        '构造柱
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherKPole, colInterKPole,
                                           axisInfo, 5, colReviseOverObj)
                        '砖柱
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherQPole, colInterQPole,
                                           axisInfo, 6, colReviseOverObj)
                        'T型墙
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherCrossT, colInterCrossT,
                                           axisInfo, 7, colReviseOverObj)
                        '现浇梁
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherGl, colInterGl,
                                           axisInfo, 8, colReviseOverObj)
                        '圈梁
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherLGirder, colInterLGirder,
                                           axisInfo, 9, colReviseOverObj)
                        '集水井
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherJsj, colInterJsj,
                                           axisInfo, 10, colReviseOverObj)
                        '板
                        GetAreaGraphyParam(curParam, face, bIsHz,
                                           colOtherBoard, colInterBoard,
                                           axisInfo, 11, colReviseOverObj)
                        ' A face piece with no overlaps from any group is skipped.
                        If colReviseOverObj Is Nothing OrElse colReviseOverObj.Count = 0 Then Continue For

                        ' Priority 0 marks the face piece itself, distinct from the group tags 1
                        ' to 11.
                        Dim morTarget As New BasicOverObjClass1
                        morTarget.priority = 0
                        morTarget.obj = curParam
                        Dim colModuleOVerObj As List(Of BasicOverObjClass) = Nothing
                        ' Resolves the face piece against all tagged pieces and fills
                        ' colModuleOVerObj with the pieces whose priority picks a field.
                        GetModuleOverObj(morTarget, colReviseOverObj, colModuleOVerObj)
                        If colModuleOVerObj Is Nothing OrElse colModuleOVerObj.Count = 0 Then Continue For

                        For Each overObj As BasicOverObjClass In colModuleOVerObj
                            ' Divides the graphic area by 1,000,000, e.g. 2,500,000 becomes 2.5.
                            Dim curArea As Double = overObj.obj.CalcArea / 1000 / 1000
                            ' Each tag here must match the integer passed to GetAreaGraphyParam
                            ' above; any other priority adds no area, but its id is still
                            ' recorded.
                            Select Case overObj.priority
                                Case 1
                                    '门头线
                                    result.interMTJModule += curArea
                                Case 2
                                    '地梁基础
                                    result.interDLJCModule += curArea
                                Case 3
                                    '坡面找平层
                                    result.interZDModule += curArea
                                Case 4
                                    '挑板/挑檐 台阶底部
                                    result.interJCLModule += curArea
                                Case 5
                                    '构造柱
                                    result.interKPoleModule += curArea
                                Case 6
                                    '砖柱
                                    result.interQPoleModule += curArea
                                Case 7
                                    'T型墙
                                    result.interTWallModule += curArea
                                Case 8
                                    '现浇梁
                                    result.interGirderModule += curArea
                                Case 9
                                    '圈梁
                                    result.interLGirderModule += curArea
                                Case 10
                                    '集水井
                                    result.interJSJModule += curArea
                                Case 11
                                    '板
                                    result.interBoardModule += curArea
                            End Select
                            ' The same once-only id rule as in GetBoardOverAreaByEntity.
                            If col3DCheckId.Contains(overObj.id.ToString) = False Then
                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        Next
                    Next
                End If
            End If
        Next
        ' Runs once after all faces, with the class's curEle, the temporary solids from every
        ' split and calcItem.
        AddErrorInfo(curEle, tempCheckColl, calcItem)
        GetMouldAarea = result
    End Function
End Class
