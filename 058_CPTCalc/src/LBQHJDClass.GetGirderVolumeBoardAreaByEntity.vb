' Works out concrete quantities where a Revit girder meets slabs, other girders, columns and
' walls, using plan-area graphics paired with absolute top and bottom heights. GetGirderParam
' builds the girder's plan strip from its midline and width, collects column, wall and
' crossing-girder areas into layer collections, then sums slab area along each side line and, if
' asked, along the bottom. GetGirderVolumeBoardAreaByEntity asks GetLevelAreaGraphy for the slabs,
' lower-id parallel girders and column or wall areas that overlap the girder, groups them by
' elevation and merges overlaps. It then adds slab and girder volume as area times height and
' subtracts slab volume over slab openings. The ByRef col3DCheckId collection is passed through
' these calls and gathers the ids of the elements used, keyed by their id text.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Collection
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.Architecture
Imports ElevationLib.MemoryProperDataClass
Imports CalcGeometry3D
Imports BoardClass
Imports ElevationLib
Imports CadLib
Imports CptLib
Imports Intersect
Imports Func.JoinRoomClass
Imports PanelAttributeChneck
Imports CptObjProperty
Imports SqlDB.sqliteTableClass
Imports ComponentLib.ComponmentClass
Imports ComponmentProperty
Imports ComponentRegionType
Imports GraphicsMathLib
Imports GraphicsMathLib.VectorCalcClass
Imports CptLib.PublicTransformLib
Imports SqlDB
Imports CommonLib.publicClassCommonLib
Imports CommonLib.PublicFunc
Imports RevitLib.PublicFunc_RevitDB
Imports GraphicsMathLib.OverlayClass
Imports CalcGeometry3D.CalcGeometry2D


Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Wraps the girder's plan area, id and heights in one OverObjClass, adds that same object to
    ''' both collections, and appends the plan area to poleObjs.
    ''' </summary>
    Private Sub AddGirderParam(ByVal girder As Autodesk.Revit.DB.Element,
                               ByVal girderAreaGraphy As CadLib.GraphicsBlock, ByVal girderUpheight As Double,
                               ByVal girderDownheight As Double,
                               ByRef objParam1 As Collection, ByRef objParam2 As Collection,
                               ByRef poleObjs() As GraphicsBlock)


        ' Both collections are created on first use, so a caller may pass Nothing the first time
        ' and reuse the filled collections afterwards.
        If objParam1 Is Nothing Then
            objParam1 = New Collection
        End If

        If objParam2 Is Nothing Then
            objParam2 = New Collection
        End If

        Dim obj As New CptLib.OverObjClass
        obj.obj = girderAreaGraphy
        obj.id = girder.Id.IntegerValue
        obj.upHeight = girderUpheight
        obj.downHeight = girderDownheight

        objParam1.Add(obj)
        objParam2.Add(obj)

        ' The array grows by one slot per call: Nothing becomes a one-slot array, otherwise ReDim
        ' Preserve keeps the old entries. For example UBound 2 (three graphics) becomes UBound 3,
        ' and the new graphic takes index 3.
        If poleObjs Is Nothing Then
            ReDim poleObjs(0)
        Else
            ReDim Preserve poleObjs(UBound(poleObjs) + 1)
        End If
        poleObjs(UBound(poleObjs)) = girderAreaGraphy

    End Sub

    ''=================================================================================================
    '' 函数摘要: 获取梁节点的体积和板面积
    ''=================================================================================================
    '' 函数参数:
    ''              girder                 梁图元
    ''              girderAreaObj          梁的截面
    ''              xs                     混凝土的系数
    ''              colCrossFloor          梁相交的楼板
    ''=================================================================================================
    '' 函数返回值:
    ''              无。
    ''=================================================================================================
    '' 调用关系:
    ''       被以下函数调用: LBQHJDClass.getFitGirderAreaParam
    '' 调用以下函数: GetLevelAreaGraphy
    ''                OrderAreaGraphysByElevation
    ''                Module_6.GetOverObjWithoutRepeat
    ''                MemoryProperDataClass.GetComponentClassName
    ''                BaseGraphy.IsCross
    ''                MemoryProperDataClass.GetBoardPlyByType
    ''=================================================================================================
    '' 修改历史:
    ''    2014-12-19  创建
    ''
    ''=================================================================================================
    Private Sub GetGirderVolumeBoardAreaByEntity(ByVal girder As Autodesk.Revit.DB.Element,
                                ByVal GirderLineGraphy As CadLib.GraphicsBlock,
                                ByVal girderAreaObj As CadLib.GraphicsBlock,
                                ByVal xs As Double,
                                ByVal colCrossFloor As Collection,
                                ByVal colParallelGirderParam As Collection,
                                ByVal poleWallGirderParam As Collection,
                                ByRef boardVol As Double,
                                ByRef girderVol As Double,
                                ByRef col3DCheckId As Collection)

        ' With no plan area there is nothing to intersect, so boardVol and girderVol keep whatever
        ' the caller passed in; they are only ever added to or subtracted from here.
        If girderAreaObj Is Nothing Then
            Exit Sub
        End If
        Dim girderDownheight As Double = 0
        Dim girderUpheight As Double = 0
        ' These absolute top and bottom heights are the girder side of every IsCross test below.
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDownheight, girderUpheight)

        ' The first layer list handed to GetOverObjWithoutRepeat, built with each layer name as
        ' its own key.
        Dim objLayerNames5 As Collection = New Collection
        objLayerNames5.Add(DB_LAYER_NAME_JMCDZBHZ_000001, DB_LAYER_NAME_JMCDZBHZ_000001)
        objLayerNames5.Add(DB_LAYER_NAME_JMCD_000001, DB_LAYER_NAME_JMCD_000001)
        objLayerNames5.Add(DB_LAYER_NAME_ZFMCD_000001, DB_LAYER_NAME_ZFMCD_000001)
        objLayerNames5.Add(DB_LAYER_NAME_JMFM_000001, DB_LAYER_NAME_JMFM_000001)
        objLayerNames5.Add(DB_LAYER_NAME_GDXD_000001, DB_LAYER_NAME_GDXD_000001)

        ' These four layers match the girder branch below, and the single layer in
        ' unsearchObjLayerNames4 matches the slab branch.
        Dim unsearchObjLayerNames As Collection = New Collection
        unsearchObjLayerNames.Add(DB_LAYER_NAME_FJ_000001, DB_LAYER_NAME_FJ_000001)
        unsearchObjLayerNames.Add(DB_LAYER_NAME_FJ_000002, DB_LAYER_NAME_FJ_000002)
        unsearchObjLayerNames.Add(DB_LAYER_NAME_FJ_000003, DB_LAYER_NAME_FJ_000003)
        unsearchObjLayerNames.Add(DB_LAYER_NAME_FJ_000004, DB_LAYER_NAME_FJ_000004)

        Dim unsearchObjLayerNames4 As Collection = New Collection
        unsearchObjLayerNames4.Add(DB_LAYER_NAME_GB_000001, DB_LAYER_NAME_GB_000001)

        '获取梁节点所在标高上相交的楼板、平行梁及柱墙的区域
        Dim colFloorHoleLevelGraphy As Collection = Nothing
        ' Also fills colFloorHoleLevelGraphy with slab-opening areas through ByRef, unless there
        ' are no crossing floors and no parallel girders.
        Dim colLevelAreaGraphy As Collection = GetLevelAreaGraphy(girder, xs, GirderLineGraphy, girderAreaObj, poleWallGirderParam,
                                                                  colCrossFloor, colParallelGirderParam, colFloorHoleLevelGraphy)

        ' 按照标高进行分组
        Dim colLevelAreaGraphy2 As Collection = OrderAreaGraphysByElevation(colLevelAreaGraphy)

        '创建梁的存在区域
        Dim girderAreaOverObj As New CptLib.OverObjClass
        girderAreaOverObj.obj = girderAreaObj
        ' CInt rounds the heights to whole numbers, to the nearest value with ties going to even,
        ' so 2999.5 becomes 3000.
        girderAreaOverObj.upHeight = CInt(girderUpheight)
        girderAreaOverObj.downHeight = CInt(girderDownheight)
        girderAreaOverObj.id = girder.Id.IntegerValue

        If colLevelAreaGraphy2 Is Nothing = False AndAlso colLevelAreaGraphy2.Count > 0 Then
            ' Each group holds areas at one elevation, so overlaps are merged only among areas at
            ' the same level.
            For Each colLevelAreaGraphy3 As Collection In colLevelAreaGraphy2
                If colLevelAreaGraphy3.Count = 0 Then Continue For
                Dim colLevelAreaGraphy4 As New Collection
                For Each areaGraphy As LevelAreaGraphy In colLevelAreaGraphy3
                    Dim overObj As New OverObjClass
                    overObj.obj = areaGraphy.areaGraphy
                    overObj.upHeight = areaGraphy.upheight
                    overObj.downHeight = areaGraphy.downheight
                    overObj.id = areaGraphy.elem.Id.IntegerValue
                    colLevelAreaGraphy4.Add(overObj)
                Next

                '合并梁节点的重叠区段内物理对象
                Dim colLevelAreaGraphy5 As Collection = Nothing
                ' Clips and merges the group against the girder's area; the resulting pieces come
                ' back in colLevelAreaGraphy5.
                GetOverObjWithoutRepeat(girderAreaOverObj, objLayerNames5, unsearchObjLayerNames,
                                             unsearchObjLayerNames4, Nothing, Nothing,
                                             colLevelAreaGraphy4, colLevelAreaGraphy5)

                If colLevelAreaGraphy5 Is Nothing = False AndAlso colLevelAreaGraphy5.Count > 0 Then
                    For i = 1 To colLevelAreaGraphy5.Count
                        Dim obj As OverObjClass = colLevelAreaGraphy5(i)
                        ' A piece with id 0 or a DBNull id has no element behind it, so it can be
                        ' neither classified nor counted.
                        If IsDBNull(obj.id) OrElse obj.id = 0 Then Continue For
                        ' The class name stored in the property table decides whether a piece
                        ' counts as slab or girder; elements without an entry are skipped.
                        Dim layerName As String = GetComponentClassName(m_doc.GetElement(New ElementId(obj.id)),
                                                                              m_doc,
                                                                              DB_DATA_TABLE_NAME_COMPERSOBJ_PROPERTY)
                        If layerName = "" Then Continue For
                        Dim minusHeight As Integer = 0
                        ' Pieces whose height range does not meet the girder's are skipped;
                        ' otherwise IsCross writes the height used below into minusHeight.
                        If IsCross(girderUpheight, girderDownheight, obj.upHeight, obj.downHeight, minusHeight) = False Then
                            Continue For
                        End If
                        If layerName = DB_LAYER_NAME_GB_000001 Then
                            Dim gbPly As Double = 0
                            ' For a piece spanning more than 1000 vertically, the height is capped
                            ' at the board thickness. For example, minusHeight 400 with thickness
                            ' 120 becomes 120, so an area of 50000 adds 6000000. A span of 1000 or
                            ' less keeps minusHeight as returned.
                            If Math.Abs(obj.upHeight - obj.downHeight) > 1000 Then
                                gbPly = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(obj.id)))
                                If minusHeight > gbPly Then
                                    minusHeight = gbPly
                                End If
                            End If
                            boardVol = boardVol + obj.obj.CalcArea * minusHeight
                        ElseIf layerName = DB_LAYER_NAME_FJ_000001 OrElse layerName = DB_LAYER_NAME_FJ_000002 OrElse
                               layerName = DB_LAYER_NAME_FJ_000003 OrElse layerName = DB_LAYER_NAME_FJ_000004 Then
                            '梁-梁相交则获取梁的体积
                            If colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Contains(obj.id) = False Then
                                Continue For
                            End If
                            girderVol = girderVol + obj.obj.CalcArea * minusHeight
                        End If

                        ' Every piece that passed the checks above, including pieces of layers
                        ' other than the two counted ones, is recorded once. col3DCheckId must
                        ' already exist, and the Contains test avoids the duplicate-key error that
                        ' Add would raise.
                        If col3DCheckId.Contains(obj.id.ToString) = False Then
                            col3DCheckId.Add(obj.id, obj.id.ToString)
                        End If
                    Next
                End If
            Next
        End If

        '处理梁节点上面所在高度位置的敷平区域内的物体
        Dim colLevelAreaGraphy11 As Collection = OrderAreaGraphysByElevation(colFloorHoleLevelGraphy)
        ' A second pass over the slab openings found by GetLevelAreaGraphy. Each opening carries
        ' its floor's id and heights, so the class lookup below resolves to that floor.
        If colLevelAreaGraphy11 Is Nothing = False AndAlso colLevelAreaGraphy11.Count > 0 Then
            For Each colLevelAreaGraphy3 As Collection In colLevelAreaGraphy11
                If colLevelAreaGraphy3.Count = 0 Then Continue For
                Dim colLevelAreaGraphy4 As New Collection
                For Each areaGraphy As LevelAreaGraphy In colLevelAreaGraphy3
                    Dim overObj As New OverObjClass
                    overObj.obj = areaGraphy.areaGraphy
                    overObj.upHeight = areaGraphy.upheight
                    overObj.downHeight = areaGraphy.downheight
                    overObj.id = areaGraphy.elem.Id.IntegerValue
                    colLevelAreaGraphy4.Add(overObj)
                Next

                '合并梁节点的重叠区段内物理对象
                Dim colLevelAreaGraphy5 As Collection = Nothing
                GetOverObjWithoutRepeat(girderAreaOverObj, objLayerNames5, unsearchObjLayerNames,
                                             unsearchObjLayerNames4, Nothing, Nothing,
                                             colLevelAreaGraphy4, colLevelAreaGraphy5)

                If colLevelAreaGraphy5 Is Nothing = False AndAlso colLevelAreaGraphy5.Count > 0 Then
                    For i = 1 To colLevelAreaGraphy5.Count
                        Dim obj As OverObjClass = colLevelAreaGraphy5(i)
                        If IsDBNull(obj.id) OrElse obj.id = 0 Then Continue For
                        Dim layerName As String = GetComponentClassName(m_doc.GetElement(New ElementId(obj.id)),
                                                                              m_doc,
                                                                              DB_DATA_TABLE_NAME_COMPERSOBJ_PROPERTY)
                        ' Only slab pieces are corrected in this pass.
                        If layerName = "" OrElse layerName <> DB_LAYER_NAME_GB_000001 Then
                            Continue For
                        End If
                        Dim minusHeight As Integer = 0
                        If IsCross(girderUpheight, girderDownheight, obj.upHeight, obj.downHeight, minusHeight) = False Then
                            Continue For
                        End If
                        ' Unlike the first pass, a tall piece's height is replaced by the board
                        ' thickness rather than capped. With thickness 120, an opening area of
                        ' 20000 removes 2400000.
                        If Math.Abs(obj.upHeight - obj.downHeight) > 1000 Then
                            minusHeight = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(obj.id)))
                        End If
                        '减去之前多计算的
                        boardVol = boardVol - obj.obj.CalcArea * minusHeight
                    Next
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Collects LevelAreaGraphy entries, each holding a plan area, top and bottom heights and the
    ''' source element. They cover slabs overlapping the girder in plan and height, parallel girders
    ''' with lower ids, and every column or wall entry passed in. Slab openings inside the girder
    ''' area go to colFloorHoleLevelGraphy.
    ''' </summary>
    Private Function GetLevelAreaGraphy(ByVal girder As Autodesk.Revit.DB.Element,
                                        ByVal xs As Double,
                                        ByVal lineGraphy As GraphicsBlock,
                                        ByVal areaGraphy As GraphicsBlock,
                                        ByVal poleWallGirderAreaParam As Collection,
                                        ByVal colCrossFloor As Collection,
                                        ByVal colParallelGirderParam As Collection,
                                        ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim retCol As New Collection

        ' In this early exit the column and wall entries are not returned either, and
        ' colFloorHoleLevelGraphy keeps the value the caller passed.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
           (colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Count = 0) Then
            GetLevelAreaGraphy = retCol
            Exit Function
        End If
        colFloorHoleLevelGraphy = New Collection

        '获取梁的标高
        Dim girderElevation As Double = 0
        Dim girderDownElevation As Double = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDownElevation, girderElevation)

        If colCrossFloor Is Nothing = False AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Element In colCrossFloor
                '获取楼板相交的上下高度
                '由于为梁节点，则楼板的上下高度一定在梁顶以下，故楼板高度一定是使用下高度
                Dim floorUpHeight As Integer = 0
                Dim floorDownHeight As Integer = 0

                '获取地板与梁使用的Xs系数
                Dim boardXs As Double = 1

                ' Family-instance slabs keep a factor of 1; other slabs read theirs through
                ' GetBoardXS.
                If TypeOf (floor) Is FamilyInstance = False Then
                    boardXs = GetBoardXS(floor.Document, m_app, floor, False)
                End If

                '如果梁使用了不同的xs而板没有，则不分析
                If Math.Abs(xs - 1) > 0.0001 AndAlso
                    Math.Abs(boardXs - 1) < 0.0001 Then
                    Continue For
                End If

                floorUpHeight = 0
                floorDownHeight = 0

                ' With a factor of 1 the slab's own absolute heights are used; otherwise they are
                ' rebuilt below from its bottom face.
                If Math.Abs(boardXs - 1) < 0.0001 Then
                    '如果使用与梁相同的Xs，则依据实体设置来确定
                    GetBoardAbsoluteUDHeight(m_doc, floor, floorUpHeight, floorDownHeight)
                Else
                    '判读实体是否相交
                    '一般情况下，实体相交则一定相交
                    '但实体在不规则区域相交可能并不比区域相交
                    '但该模块只能是合理区域相交的，在不合理区域相交搜索则为错误
                    If Intersect.IsSolidIntersect(curEle, floor) = False Then
                        ' A slab whose solid does not meet curEle, the element held by the class
                        ' rather than the girder argument, is skipped.
                        Continue For
                    End If

                    '否则需要使用楼板的标高及楼板的厚度来依据求出来其标高
                    Dim floorBottomFace As Autodesk.Revit.DB.PlanarFace = Nothing
                    ' Floors, ceilings, footprint roofs and extrusion roofs give their bottom face
                    ' through GetHostObjectBottomFace; other types get it through
                    ' GetBottomCurveArray, which writes the face ByRef.
                    If TypeOf floor Is Autodesk.Revit.DB.Floor OrElse
                     TypeOf floor Is Autodesk.Revit.DB.Ceiling OrElse
                     TypeOf floor Is Autodesk.Revit.DB.FootPrintRoof OrElse
                     TypeOf floor Is Autodesk.Revit.DB.ExtrusionRoof Then
                        floorBottomFace = GetHostObjectBottomFace(floor)
                    Else
                        GetBottomCurveArray(floor.Document, m_app, floor, False, floorBottomFace)
                    End If
                    If floorBottomFace Is Nothing Then
                        Continue For
                    End If
                    Dim ptb As CadLib.PointDouble
                    Dim pte As CadLib.PointDouble
                    ' The girder line's end points are used to find its plan midpoint.
                    lineGraphy.GetBegEndPoint(ptb, pte)

                    '获取梁厚度中点
                    Dim floorHeigt As Double = GetBoardPlyByType(m_doc, floor)
                    ' The midpoint is converted from millimetres to feet (304.8 mm per foot), the
                    ' unit of Revit face geometry.
                    Dim pt1x As Double = ((ptb.X + pte.X) / 2) / 304.8
                    Dim pt1y As Double = ((ptb.Y + pte.Y) / 2) / 304.8

                    ' The bottom face's plane equation is solved for Z at the midpoint and
                    ' converted back to millimetres. For example, origin (0, 0, 10), normal (0.1,
                    ' 0, -0.995) and midpoint x = 5 give 10 + 0.5/0.995 ≈ 10.5025 ft, about 3201
                    ' mm.
                    floorDownHeight = (floorBottomFace.Origin.Z - (floorBottomFace.FaceNormal.X * (pt1x - floorBottomFace.Origin.X) +
                                       floorBottomFace.FaceNormal.Y * (pt1y - floorBottomFace.Origin.Y)) /
                                       floorBottomFace.FaceNormal.Z) *
                                       304.8
                    ' The top is the bottom plus thickness times the factor, for example 3201 +
                    ' 120 × 1.5 = 3381.
                    floorUpHeight = floorDownHeight + floorHeigt * boardXs

                End If


                '判断梁是否与界面相交
                Dim minusHeight As Integer = 0
                ' The girder and slab heights are rounded to integers before the vertical overlap
                ' test.
                If IsCross(CInt(girderElevation), CInt(girderDownElevation),
                                           CInt(floorUpHeight), CInt(floorDownHeight), minusHeight) = False Then
                    Continue For
                End If

                ' The plan overlap is tested on the slab's bottom area alone, without needing a
                ' solid intersection.
                Dim areaTestObj As GraphicsBlock = GetBoardBottomAreaObj(floor)
                If areaTestObj Is Nothing Then Continue For
                '检查区域是否在某一区域平面相交（不要求实体相交）
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaTestObj) = False Then
                    Continue For
                End If

                Dim objLeve As LevelAreaGraphy
                objLeve.areaGraphy = areaTestObj
                objLeve.upheight = CInt(floorUpHeight)
                objLeve.downheight = CInt(floorDownHeight)
                objLeve.elem = floor
                retCol.Add(objLeve)

                '获取楼板上与梁区域相交的所有洞口区域
                Dim objCol As Collection = GetHoleObj(m_doc, m_app, floor)
                If (objCol Is Nothing) OrElse objCol.Count = 0 Then Continue For
                For Each obj As GraphicsBlock In objCol
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, obj) = False Then Continue For
                    Dim objLeve1 As LevelAreaGraphy
                    objLeve1.areaGraphy = obj
                    objLeve1.upheight = CInt(floorUpHeight)
                    objLeve1.downheight = CInt(floorDownHeight)
                    objLeve1.elem = floor
                    colFloorHoleLevelGraphy.Add(objLeve1)
                Next


            Next
        End If

        '获取梁相交的平行梁
        If colParallelGirderParam Is Nothing = False AndAlso colParallelGirderParam.Count > 0 Then
            For Each crossParam As OverObjClass In colParallelGirderParam
                If crossParam.obj Is Nothing OrElse IsDBNull(crossParam.id) Then Continue For
                If crossParam.id = 0 Then Continue For
                ' Only girders with a lower id are taken. In a pair of parallel girders, the
                ' shared region is therefore listed only when the higher-id girder is processed.
                If crossParam.id >= girder.Id.IntegerValue Then Continue For


                Dim objLeve As LevelAreaGraphy
                objLeve.areaGraphy = crossParam.obj
                objLeve.upheight = crossParam.upHeight
                objLeve.downheight = crossParam.downHeight
                objLeve.elem = m_doc.GetElement(New ElementId(crossParam.id))
                retCol.Add(objLeve)
            Next
        End If
        ' Column and wall entries are added without any plan or height check here.
        If (poleWallGirderAreaParam Is Nothing = False AndAlso poleWallGirderAreaParam.Count > 0) Then
            For Each polewall As OverObjClass In poleWallGirderAreaParam
                Dim objLeve As LevelAreaGraphy
                objLeve.areaGraphy = polewall.obj
                objLeve.upheight = polewall.upHeight
                objLeve.downheight = polewall.downHeight
                objLeve.elem = m_doc.GetElement(New ElementId(polewall.id))
                retCol.Add(objLeve)
            Next
        End If
        GetLevelAreaGraphy = retCol
    End Function

    ''===================================================================================
    '' 函数摘要: 计算第四类区域的体积和剖视方向的投影面积
    ''===================================================================================
    ''===================================================================================
    '' 函数参数:
    ''              colCrossKQPole         相交的开洞柱
    ''              colCrossTwall          相交的开洞结构墙
    ''              colCrossGirder         相交的梁
    ''              colCrossFloor          相交的楼板
    ''              colCrossStairs         相交的楼梯
    ''              girderElem             计算的梁
    ''              gParam                 梁的属性
    ''===================================================================================
    '' 函数返回值:
    ''              无。
    ''===================================================================================
    '' 调用关系:
    ''       被以下函数调用: LBQHJDClass.GetGirderAreaParam
    '' 调用以下函数: BaseGraphy.GetAreaObj
    ''                Module_6.CalcModulePoleWallArea
    ''                LBQHJDClass.GetCrossGirderLength
    ''                LBQHJDClass.GirderAreaParam
    ''                BaseGraphy.AddParam
    ''                LBQHJDClass.getGirderModuleBoardAreaByEntity
    ''===================================================================================
    '' 修改历史:
    ''    2014-10-26  创建
    ''
    ''===================================================================================
    Private Sub GetGirderParam(ByVal colCrossKQPole As Collection, ByVal colCrossTwall As Collection, ByVal colCrossGirder As Collection,
                               ByVal colCrossFloor As Collection, ByVal colCrossStairs As Collection, ByVal GriderMidLine As CadLib.GraphicsBlock,
                               ByVal girderElem As Autodesk.Revit.DB.Element,
                               ByRef gParam As GirderAreaParam,
                               ByVal isAddBottom As Boolean,
                               ByRef col3DCheckId As Collection)

        ' A fresh GirderAreaParam is created, so the boardArea sums below start from its default
        ' value.
        gParam = New GirderAreaParam
        '梁的长度
        gParam.len = GriderMidLine.CalcLen        '长度，单位mm

        '获取梁的截面
        GetGriderHeight(m_doc, girderElem, gParam.height, gParam.width, m_app)
        ' The plan strip extends half the girder width on each side of the midline, with the half
        ' width rounded by CInt.
        Dim girderAreaObj As GraphicsBlock = GetAreaObj(GriderMidLine, CInt(gParam.width / 2))

        '获取梁的平行线
        Dim girderSideLine() As GraphicsBlock = GetGirderSideLine(girderAreaObj, GriderMidLine)

        '计算梁节点与柱，砼墙的汇入面积
        Dim colModuleLayer As Collection = New Collection
        Dim colModuleLayer1 As Collection = New Collection
        Dim colModuleLayer2 As Collection = New Collection
        Dim girderPoleAreaObj() As GraphicsBlock = Nothing

        ' Fills girderPoleAreaObj and the three layer collections that the next call and the
        ' board-area calls use, so this call must come first.
        CalcModulePoleWallArea(girderElem, GriderMidLine, girderSideLine, girderAreaObj,
                               isAddBottom, colCrossKQPole, colCrossTwall,
                               girderPoleAreaObj, gParam.poleArea, gParam.twallArea, colModuleLayer,
                               colModuleLayer1, colModuleLayer2, col3DCheckId)

        '计算梁节点与梁的汇入面积
        Dim poleOverObjParamer As Collection = Nothing
        Dim girderFacadeAreaElemParam1 As ElementArray = New ElementArray
        Dim girderFacadeAreaElemParam2 As ElementArray = New ElementArray
        ' Reads colModuleLayer1, colModuleLayer2 and girderPoleAreaObj, and returns
        ' poleOverObjParamer, which AddParam then merges into all three layer collections.
        GetCrossGirderLength(girderElem, girderSideLine, GriderMidLine, girderAreaObj, colCrossGirder,
                             isAddBottom, colModuleLayer1, colModuleLayer2, girderPoleAreaObj,
                             gParam.bigger, gParam.relater,
                             girderFacadeAreaElemParam1,
                             girderFacadeAreaElemParam2,
                             poleOverObjParamer, gParam.girderArea, col3DCheckId)

        '将梁节点在梁区域内的柱和砼墙的汇入面积补全重叠区域内的构件，使得整个梁区域全部覆盖
        AddParam(colModuleLayer, poleOverObjParamer)
        AddParam(colModuleLayer1, poleOverObjParamer)
        AddParam(colModuleLayer2, poleOverObjParamer)


        '计算需要计算砼板体积的范围
        Dim subA As Integer = Nothing
        Dim subB As Integer = Nothing
        ' Also receives col3DCheckId and colModuleLayer along with the crossing girders and column
        ' areas.
        CalcSubLen(colCrossGirder, GriderMidLine, girderElem, subA, subB, girderPoleAreaObj, col3DCheckId, colModuleLayer)

        '梁间侧面砼板面积
        '获取梁节点区域的混凝土梁节点的砼板的面积
        gParam.boardArea = gParam.boardArea + GetGirderModuleBoardAreaByEntity(girderElem,
                                                            girderSideLine(0),
                                                            girderAreaObj, 1, colCrossFloor,
                                                            Nothing, colModuleLayer1,
                                                            Nothing, Nothing,
                                                            False, 0, 0, 0)
        ' The second side line is paired with colModuleLayer2, just as the first was paired with
        ' colModuleLayer1; both use a factor of 1.
        gParam.boardArea = gParam.boardArea + GetGirderModuleBoardAreaByEntity(girderElem,
                                                            girderSideLine(1),
                                                            girderAreaObj, 1, colCrossFloor,
                                                            Nothing, colModuleLayer2,
                                                            Nothing, Nothing,
                                                            False, 0, 0, 0)
        ' The bottom adjustment is added only when isAddBottom is set, and it uses the combined
        ' colModuleLayer.
        If isAddBottom Then
            '若边上有砼墙或梁，则底部要去除其面积
            gParam.boardArea = gParam.boardArea + _
                GetGirderBottomSubArea(girderElem, girderAreaObj, colCrossFloor, colModuleLayer, col3DCheckId)
        End If

        gParam.name = girderElem.Name
    End Sub


End Class
