' Measures how much of one solid's surface area and volume is taken up by each of twelve
' categories of neighbouring elements held in a ZmInterElem. GetZMSubArea first splits the solid
' against every category. It then walks the supplied faces: planar faces are flattened to 2D
' shapes whose overlaps are resolved by priority code, and curved faces take their share from
' solids that intersect the whole solid. GetZMSubVol sums intersection volumes per category
' instead. Both methods gather ids in a local colCheckId that is passed to AddErrorInfo at the
' end, and both write into the caller's col3DCheckId.
Imports CptLib
Imports RevitLib
Imports Func.CommonCalc
Imports Func.SpecialParamClass
Imports Autodesk.Revit.DB
Imports Graph = CptLib.AutoCreateClass


Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns per-category deducted areas for the faces in curFaceArr, scaled down by 10^6. Planar
    ''' and curved faces take different routes, but both add into the same ZmModuleInfo fields, so a
    ''' result is the sum over every face in the array.
    ''' </summary>
    Private Function GetZMSubArea(ByVal zmSolid As Solid, ByVal curFaceArr As FaceArray, _
        ByVal zmInterElem As ZmInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As ZmModuleInfo

        Dim curZmModule As New ZmModuleInfo

        ' With no solid or no intersecting-element set, an all-default ZmModuleInfo comes back at
        ' once, and AddErrorInfo is never called for this item.
        If zmSolid Is Nothing OrElse zmInterElem Is Nothing Then
            Return curZmModule
        End If
        Dim curZmSolid As Solid = zmSolid

        ' This one collection is shared by every helper call below, so ids from all categories end
        ' up in the single AddErrorInfo report at the end.
        Dim colCheckId As New Collection


        '获取各个物体的相交数据发音
        'Board
        Dim Board_Inter As List(Of SolidInfo)
        Dim Board_Diff As List(Of SolidInfo)
        ' The _With lists stay empty for planar faces; they are only assigned once the first
        ' non-planar face is reached.
        Dim Board_With As List(Of SolidInfo)
        Board_Inter = New List(Of SolidInfo)
        Board_Diff = New List(Of SolidInfo)
        Board_With = New List(Of SolidInfo)
        ' Each category block follows this pattern: the same solid is split against that
        ' category's collection, and the resulting Inter and Diff lists are read later by the
        ' planar-face branch.
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterBoard, Board_Inter, Board_Diff, colCheckId, False)

        '钻洞
        Dim ZD_Inter As List(Of SolidInfo)
        Dim ZD_Diff As List(Of SolidInfo)
        Dim ZD_With As List(Of SolidInfo)
        ZD_Inter = New List(Of SolidInfo)
        ZD_Diff = New List(Of SolidInfo)
        ZD_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterZD, ZD_Inter, ZD_Diff, colCheckId, False)


        '接索接，夹持
        '3.2.7	主材与接索接或木构件的接触面，计算其中接索接的外轮廓及其正投影轮廓的面积，将计算结果进行插值计算，在主材上扣除接索接的相应面积；同时按构件计算接索接的体积。
        Dim JSJ_Inter As List(Of SolidInfo)
        Dim JSJ_Diff As List(Of SolidInfo)
        Dim JSJ_With As List(Of SolidInfo)
        JSJ_Inter = New List(Of SolidInfo)
        JSJ_Diff = New List(Of SolidInfo)
        JSJ_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterJSJ, JSJ_Inter, JSJ_Diff, colCheckId, False)

        '3.2.8	主材与构件的夹持槽口或夹持空洞接触面，计算上下夹持的外轮廓及其正投影轮廓的面积，将计算结果进行插值计算，在主材上扣除上下夹持的相应面积。
        Dim SBJC_Inter As List(Of SolidInfo)
        Dim SBJC_Diff As List(Of SolidInfo)
        Dim SBJC_With As List(Of SolidInfo)
        SBJC_Inter = New List(Of SolidInfo)
        SBJC_Diff = New List(Of SolidInfo)
        SBJC_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterSBJC, SBJC_Inter, SBJC_Diff, colCheckId, False)

        '通心夹持
        Dim TXJC_Inter As List(Of SolidInfo)
        Dim TXJC_Diff As List(Of SolidInfo)
        Dim TXJC_With As List(Of SolidInfo)
        TXJC_Inter = New List(Of SolidInfo)
        TXJC_Diff = New List(Of SolidInfo)
        TXJC_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterTXJC, TXJC_Inter, TXJC_Diff, colCheckId, False)

        '进持构建连接
        Dim JCLJC_Inter As List(Of SolidInfo)
        Dim JCLJC_Diff As List(Of SolidInfo)
        Dim JCLJC_With As List(Of SolidInfo)
        JCLJC_Inter = New List(Of SolidInfo)
        JCLJC_Diff = New List(Of SolidInfo)
        JCLJC_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterJCL, JCLJC_Inter, JCLJC_Diff, colCheckId, False)

        '带螺栓构建连接
        Dim DLJC_Inter As List(Of SolidInfo)
        Dim DLJC_Diff As List(Of SolidInfo)
        Dim DLJC_With As List(Of SolidInfo)
        DLJC_Inter = New List(Of SolidInfo)
        DLJC_Diff = New List(Of SolidInfo)
        DLJC_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterDLJC, DLJC_Inter, DLJC_Diff, colCheckId, False)

        '明套接
        Dim MAT_Inter As List(Of SolidInfo)
        Dim MAT_Diff As List(Of SolidInfo)
        Dim MAT_With As List(Of SolidInfo)
        MAT_Inter = New List(Of SolidInfo)
        MAT_Diff = New List(Of SolidInfo)
        MAT_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterMTJ, MAT_Inter, MAT_Diff, colCheckId, False)


        '柱帽，柱，板，墙体，梁
        Dim ZM1_Inter As List(Of SolidInfo)
        Dim ZM1_Diff As List(Of SolidInfo)
        Dim ZM1_With As List(Of SolidInfo)
        ZM1_Inter = New List(Of SolidInfo)
        ZM1_Diff = New List(Of SolidInfo)
        ZM1_With = New List(Of SolidInfo)
        ' The caps come in two separate collections, ZM1 and ZM2; both later report under priority
        ' code 9 and both add into interZMModule.
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterZM1, ZM1_Inter, ZM1_Diff, colCheckId, False)

        Dim ZM2_Inter As List(Of SolidInfo)
        Dim ZM2_Diff As List(Of SolidInfo)
        Dim ZM2_With As List(Of SolidInfo)
        ZM2_Inter = New List(Of SolidInfo)
        ZM2_Diff = New List(Of SolidInfo)
        ZM2_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterZM2, ZM2_Inter, ZM2_Diff, colCheckId, False)


        Dim Pole_Inter As List(Of SolidInfo)
        Dim Pole_Diff As List(Of SolidInfo)
        Dim Pole_With As List(Of SolidInfo)
        Pole_Inter = New List(Of SolidInfo)
        Pole_Diff = New List(Of SolidInfo)
        Pole_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterPole, Pole_Inter, Pole_Diff, colCheckId, False)


        Dim TWall_Inter As List(Of SolidInfo)
        Dim TWall_Diff As List(Of SolidInfo)
        Dim TWall_With As List(Of SolidInfo)
        TWall_Inter = New List(Of SolidInfo)
        TWall_Diff = New List(Of SolidInfo)
        TWall_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterTWall, TWall_Inter, TWall_Diff, colCheckId, False)

        Dim Girder_Inter As List(Of SolidInfo)
        Dim Girder_Diff As List(Of SolidInfo)
        Dim Girder_With As List(Of SolidInfo)
        Girder_Inter = New List(Of SolidInfo)
        Girder_Diff = New List(Of SolidInfo)
        Girder_With = New List(Of SolidInfo)
        GetInterAndDiffSolid(curZmSolid, zmInterElem.colInterGirder, Girder_Inter, Girder_Diff, colCheckId, False)

        '需要求的面积
        Dim ptLeft As Line = Nothing
        Dim ptRight As Line = Nothing
        Dim ptOrigin As XYZ = Nothing
        Dim vecLeft As XYZ = Nothing
        Dim vecRight As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        Dim axisInfo As New MTJClass.AxisInformation
        ' This flag only controls whether the whole-solid intersection lists for curved faces
        ' still need computing. It starts True and is cleared after the first non-planar face.
        Dim isLeft As Boolean = True

        '全部起点在左下角
        If (Not curFaceArr Is Nothing AndAlso curFaceArr.Size > 0) Then
            For Each curFace As Face In curFaceArr
                If TypeOf curFace Is PlanarFace Then
                    '平面
                    Dim isXoy As Boolean = False
                    ' A planar face has one normal everywhere, so sampling the middle of its UV
                    ' range is enough. A normal of (0,0,-1) gives |-1+1| = 0 < PRECISION, so the
                    ' face counts as horizontal. A normal of (0,0.6,0.8) gives 0.2 and 1.8, so it
                    ' does not.
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isXoy = True
                    End If

                    ' A face for which GetRelativeCoordinate returns False contributes nothing.
                    ' Otherwise the axes and origin it produced are copied into axisInfo for the
                    ' transform and the comparisons below.
                    If (CalcGeometry3D.GetRelativeCoordinate(curFace, ptLeft, ptRight, ptOrigin, vecLeft, vecRight, xyzRef)) Then
                        axisInfo.axisX = ptLeft
                        axisInfo.axisY = ptRight
                        axisInfo.originPt = ptOrigin
                        axisInfo.vectorX = vecLeft
                        axisInfo.vectorY = vecRight
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        Dim curFaceGra() As GraphicsWithHole = Nothing
                        ' Horizontal faces are flattened without axisInfo. Tilted or vertical
                        ' faces are flattened in the local axes just computed, so every face
                        ' yields 2D shapes in a plane of its own.
                        If isXoy Then
                            CalcTransform.TransformFaceToAreaGraphy(curFace, curFaceGra)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, curFaceGra)
                        End If

                        If (Not curFaceGra Is Nothing) Then
                            For Each curSubGra As GraphicsWithHole In curFaceGra
                                '比较获取值
                                Dim areaOverObjList As List(Of BasicOverObjClass1) = Nothing

                                ' All thirteen calls share areaOverObjList, which starts as
                                ' Nothing. Each call tags its category with a code from 1 to 12,
                                ' and the Select Case below reads that same code to pick the
                                ' field.
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, MAT_Diff, MAT_Inter, axisInfo, 1, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, DLJC_Diff, DLJC_Inter, axisInfo, 2, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, ZD_Diff, ZD_Inter, axisInfo, 3, areaOverObjList)

                                GetAreaGraphyParam(curSubGra, curFace, isXoy, JSJ_Diff, JSJ_Inter, axisInfo, 4, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, JCLJC_Diff, JCLJC_Inter, axisInfo, 5, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, TXJC_Diff, TXJC_Inter, axisInfo, 6, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, SBJC_Diff, SBJC_Inter, axisInfo, 7, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, Board_Diff, Board_Inter, axisInfo, 8, areaOverObjList)

                                GetAreaGraphyParam(curSubGra, curFace, isXoy, ZM1_Diff, ZM1_Inter, axisInfo, 9, areaOverObjList)
                                ' ZM2 goes through the overload that takes only the Diff list. It
                                ' uses code 9 like ZM1, so overlaps from both cap collections land
                                ' in interZMModule.
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, ZM2_Diff, axisInfo, 9, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, Pole_Diff, Pole_Inter, axisInfo, 10, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, TWall_Diff, TWall_Inter, axisInfo, 11, areaOverObjList)
                                GetAreaGraphyParam(curSubGra, curFace, isXoy, Girder_Diff, Girder_Inter, axisInfo, 12, areaOverObjList)

                                ' When no category produced an overlap for this shape, there is
                                ' nothing to resolve and the shape adds no area.
                                If (Not areaOverObjList Is Nothing AndAlso areaOverObjList.Count <> 0) Then
                                    '获取最外层已删除的图形
                                    Dim curBasicOverObj As New BasicOverObjClass1
                                    ' The face shape itself is wrapped with priority 0, a code no
                                    ' category uses, so it stays distinct from the overlapping
                                    ' objects passed to GetModuleOverObj.
                                    curBasicOverObj.priority = 0
                                    curBasicOverObj.obj = curSubGra

                                    Dim delOverMoldList As List(Of BasicOverObjClass) = Nothing
                                    GetModuleOverObj(curBasicOverObj, areaOverObjList, delOverMoldList)
                                    '计算删除的面积
                                    If (Not delOverMoldList Is Nothing AndAlso delOverMoldList.Count <> 0) Then
                                        For Each overObj As BasicOverObjClass In delOverMoldList
                                            ' The area is divided by 1000 twice. For example,
                                            ' 2,500,000 in the units CalcArea returns becomes 2.5
                                            ' in the result.
                                            Dim curArea As Double = overObj.obj.CalcArea / 1000 / 1000
                                            ' The code picks the target field. A code outside 1 to
                                            ' 12 adds no area, but its id is still recorded below.
                                            Select Case overObj.priority
                                                Case 1
                                                    curZmModule.interMTJModule += curArea
                                                Case 2
                                                    curZmModule.interDLJCModule += curArea
                                                Case 3
                                                    curZmModule.interZDModule += curArea
                                                Case 4
                                                    curZmModule.interJSJModule += curArea
                                                Case 5
                                                    curZmModule.interJCLModule += curArea
                                                Case 6
                                                    curZmModule.interTXJCModule += curArea
                                                Case 7
                                                    curZmModule.interSBJCModule += curArea
                                                Case 8
                                                    curZmModule.interBoardModule += curArea
                                                Case 9
                                                    curZmModule.interZMModule += curArea
                                                Case 10
                                                    curZmModule.interPoleModule += curArea
                                                Case 11
                                                    curZmModule.interTWallModule += curArea
                                                Case 12
                                                    curZmModule.interGirderModule += curArea
                                            End Select

                                            ' The Collection is keyed by the id text, and adding
                                            ' an existing key raises an error. The Contains check
                                            ' therefore lets the same element be deducted on
                                            ' several faces while being listed only once.
                                            If (Not col3DCheckId.Contains(overObj.id.ToString())) Then
                                                col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                            End If

                                        Next
                                    End If
                                End If

                            Next
                        End If

                    End If

                Else

                    '非平面
                    If isLeft Then
                        ' These intersections use the whole solid, not the face, so they are
                        ' computed once on the first curved face and reused for every later curved
                        ' face.
                        MAT_With = GetInterSolid(zmInterElem.colInterMTJ, curZmSolid, colCheckId, False)

                        DLJC_With = GetInterSolid(zmInterElem.colInterDLJC, curZmSolid, colCheckId, False)

                        ZD_With = GetInterSolid(zmInterElem.colInterZD, curZmSolid, colCheckId, False)

                        JSJ_With = GetInterSolid(zmInterElem.colInterJSJ, curZmSolid, colCheckId, False)

                        JCLJC_With = GetInterSolid(zmInterElem.colInterJCL, curZmSolid, colCheckId, False)

                        TXJC_With = GetInterSolid(zmInterElem.colInterTXJC, curZmSolid, colCheckId, False)

                        SBJC_With = GetInterSolid(zmInterElem.colInterSBJC, curZmSolid, colCheckId, False)

                        Board_With = GetInterSolid(zmInterElem.colInterBoard, curZmSolid, colCheckId, False)

                        ZM1_With = GetInterSolid(zmInterElem.colInterZM1, curZmSolid, colCheckId, False)

                        ZM2_With = GetInterSolid(zmInterElem.colInterZM2, curZmSolid, colCheckId, False)

                        Pole_With = GetInterSolid(zmInterElem.colInterPole, curZmSolid, colCheckId, False)

                        TWall_With = GetInterSolid(zmInterElem.colInterTWall, curZmSolid, colCheckId, False)

                        Girder_With = GetInterSolid(zmInterElem.colInterGirder, curZmSolid, colCheckId, False)

                        ' Clearing the flag here keeps later curved faces from repeating the
                        ' intersection pass.
                        isLeft = False
                    End If

                    '明套接
                    curZmModule.interMTJModule += GetNeedSubArea(curFace, MAT_With, True)
                    '钻洞
                    curZmModule.interDLJCModule += GetNeedSubArea(curFace, DLJC_With, True)
                    curZmModule.interZDModule += GetNeedSubArea(curFace, ZD_With, True)

                    '接索接，夹持
                    curZmModule.interJSJModule += GetNeedSubArea(curFace, JSJ_With, True)
                    '构件连接
                    curZmModule.interJCLModule += GetNeedSubArea(curFace, JCLJC_With, True)

                    '通心夹
                    curZmModule.interTXJCModule += GetNeedSubArea(curFace, TXJC_With, True)

                    '上下夹
                    curZmModule.interSBJCModule += GetNeedSubArea(curFace, SBJC_With, True)


                    curZmModule.interBoardModule += GetNeedSubArea(curFace, Board_With, True)

                    '柱帽
                    curZmModule.interZMModule += GetNeedSubArea(curFace, ZM1_With, True)
                    '柱帽
                    curZmModule.interZMModule += GetNeedSubArea(curFace, ZM2_With, True)

                    '柱
                    curZmModule.interPoleModule += GetNeedSubArea(curFace, Pole_With, True)
                    '墙体
                    curZmModule.interTWallModule += GetNeedSubArea(curFace, TWall_With, True)
                    '梁
                    curZmModule.interGirderModule += GetNeedSubArea(curFace, Girder_With, True)

                End If
            Next

        End If

        ' The report runs after every face, including when the face array was empty. It covers
        ' only the local colCheckId, not col3DCheckId.
        AddErrorInfo(curEle, colCheckId, calcItem)
        Return curZmModule
    End Function

    ''' <summary>
    ''' 获取自墩的扣减体积
    ''' </summary>
    ''' <param name="zmSolid">当前处理自墩的Solid</param>
    ''' <param name="zmInterElem">相关实体</param>
    Private Function GetZMSubVol(ByVal zmSolid As Solid, ByVal zmInterElem As ZmInterElem, _
        ByRef col3DCheckId As Collection, ByVal calcItem As String) As ZmVolumeInfo

        ' Unlike the area method, no faces are involved. Each category's intersection volume is
        ' taken against the whole solid and stored in its own field.
        Dim curZmModule As New ZmVolumeInfo

        ' Null inputs return an all-default ZmVolumeInfo and skip the AddErrorInfo call.
        If zmSolid Is Nothing OrElse zmInterElem Is Nothing Then
            Return curZmModule
        End If
        Dim curZmSolid As Solid = zmSolid
        ' The local collection gathers ids from all twelve calls for the single report at the end,
        ' while col3DCheckId is handed straight through to each call.
        Dim colCheckId As New Collection

        Dim colInterMTJ As Collection
        Dim colInterDLJC As Collection
        Dim colInterZD As Collection
        Dim colInterJSJ As Collection
        Dim colInterJCL As Collection
        Dim colInterTXJC As Collection
        Dim colInterSBJC As Collection
        Dim colInterBoard As Collection
        Dim colInterZM As Collection

        Dim colInterPole As Collection
        Dim colInterTWall As Collection
        Dim colInterGirder As Collection


        '板
        colInterBoard = zmInterElem.colInterBoard
        ' The volume is divided by 1000 three times. For example, 3,000,000,000 in the units
        ' GetIntersectVolume returns becomes 3.
        curZmModule.interBoardVol = GetIntersectVolume(colInterBoard, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '柱帽
        colInterZM = zmInterElem.colInterZM
        ' Caps are read here from the single colInterZM collection, not from the ZM1 and ZM2
        ' collections used by the area method.
        curZmModule.interZMVol = GetIntersectVolume(colInterZM, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '钻洞
        colInterZD = zmInterElem.colInterZD
        curZmModule.interZDVol = GetIntersectVolume(colInterZD, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '接索接
        colInterJSJ = zmInterElem.colInterJSJ
        curZmModule.interJSJVol = GetIntersectVolume(colInterJSJ, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '上下夹持
        colInterSBJC = zmInterElem.colInterSBJC
        curZmModule.interSBJCVol = GetIntersectVolume(colInterSBJC, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '明套接
        colInterMTJ = zmInterElem.colInterMTJ
        curZmModule.interMTJVol = GetIntersectVolume(colInterMTJ, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '通心夹持
        colInterTXJC = zmInterElem.colInterTXJC
        curZmModule.interTXJCVol = GetIntersectVolume(colInterTXJC, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '带螺栓的夹持
        colInterDLJC = zmInterElem.colInterDLJC
        curZmModule.interDLJCVol = GetIntersectVolume(colInterDLJC, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        '构件连接
        colInterJCL = zmInterElem.colInterJCL
        curZmModule.interJCLVol = GetIntersectVolume(colInterJCL, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '柱
        colInterPole = zmInterElem.colInterPole
        curZmModule.interPoleVol = GetIntersectVolume(colInterPole, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '墙
        colInterTWall = zmInterElem.colInterTWall
        curZmModule.interTWallVol = GetIntersectVolume(colInterTWall, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        '梁
        colInterGirder = zmInterElem.colInterGirder
        curZmModule.interGirderVol = GetIntersectVolume(colInterGirder, curZmSolid, colCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        ' AddErrorInfo reports the ids collected across all twelve volume calls under calcItem,
        ' then the filled volumes are returned.
        AddErrorInfo(curEle, colCheckId, calcItem)
        Return curZmModule
    End Function


End Class
