' Measures how much of a wall's surface is covered by intersecting columns, block equipment, other
' walls and slabs, adding each category's area into a TWallModuleInfo. GetWallSubArea2 first
' gathers, per category, the solids touching the wall solid, then picks a path from the first
' face's type. Planar faces are flattened into 2D regions, the intersecting pieces are overlaid on
' each region and their areas summed by a numeric tag. Other faces fall back to 3D unions that are
' subtracted from one another before one face is measured. The id of each 2D piece found is
' recorded once in the caller's collection.
Imports Autodesk.Revit.DB
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcTransform
Imports CPTCalc.Intersect
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "墙2.0"

    ''' <summary>
    ''' Totals start from a new TWallModuleInfo, so they cover this call only; col3DCheckId is ByRef
    ''' and keyed by the id's string form, so ids already present from earlier calls are kept and
    ''' not added twice.
    ''' </summary>
    Private Function GetWallSubArea2(ByVal curSolid As Solid, ByVal colFace As List(Of Face),
                       ByVal twallInterElem As WallClass.TWallInterElem,
                       ByRef col3DCheckId As Collection,
                       ByVal calcItem As String) As TWallModuleInfo
        Dim wallModuleInfo As New TWallModuleInfo

        ' solidSub is the same reference as curSolid; all five category queries below test against
        ' it.
        Dim solidSub As Solid = curSolid
        Dim colNew As New Collection
        Dim colDiff As New Collection
        '柱子
        Dim listInterPole As New List(Of SolidInfo)
        ' Each category fills a full list and a trunk list; the 2D path uses both lists for the
        ' first three categories, the 3D path uses only the full lists.
        Dim listInterPoleTrunk As New List(Of SolidInfo)
        Dim interPolesUnion As Solid = Nothing
        GetInterSolid(solidSub, twallInterElem.colInterPole, listInterPole, listInterPoleTrunk, colNew, False)

        '砌块设备
        Dim listInterRFQPole As New List(Of SolidInfo)
        Dim listInterRFQPoleTrunk As New List(Of SolidInfo)
        Dim interRFQPolesUnion As Solid = Nothing
        GetInterSolid(solidSub, twallInterElem.listInterRFQPole, listInterRFQPole, listInterRFQPoleTrunk, colNew, False)

        '墙体
        Dim listInterTWall1 As New List(Of SolidInfo)
        Dim listInterTWall1Trunk As New List(Of SolidInfo)
        Dim interTWallsUnion1 As Solid = Nothing
        GetInterSolid(solidSub, twallInterElem.colInterTWall1, listInterTWall1, listInterTWall1Trunk, colNew, False)

        Dim listInterTWall2 As New List(Of SolidInfo)
        Dim listInterTWall2Trunk As New List(Of SolidInfo)
        Dim interTWallsUnion2 As Solid = Nothing
        ' The second wall set and the slabs go through GetInterAndDiffSolid rather than
        ' GetInterSolid.
        GetInterAndDiffSolid(solidSub, twallInterElem.colInterTWall2, listInterTWall2, listInterTWall2Trunk, colNew, False)

        '板
        Dim listInterBoard As New List(Of SolidInfo)
        Dim listInterBoardTrunk As New List(Of SolidInfo)
        Dim interBoardsUnion As Solid = Nothing
        GetInterAndDiffSolid(solidSub, twallInterElem.colInterBoard, listInterBoard, listInterBoardTrunk, colNew, False)

        Dim dirVectorX As Line = Nothing
        Dim dirVectorY As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vecX As XYZ = Nothing
        Dim vecY As XYZ = Nothing

        ' xRef and yRef stay 0 and are copied unchanged into axisInfo for every face.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = Databases.XYZRef

        Dim axisInfo As New MTJClass.AxisInformation
        Dim bCalFace As Boolean = True
        ' The choice of method rests on colFace(0) alone, so all faces are assumed to share its
        ' type.
        If TypeOf (colFace(0)) Is PlanarFace Then
            Dim areaGraphyHatchs() As GraphicsWithHole = Nothing
            '遍历所有表面，求所有表面的面域
            For Each facei In colFace
                Dim bFaceRevert As Boolean = False
                Dim normalV1 As XYZ = facei.ComputeNormal(New UV(0.5, 0.5))
                ' A face whose normal has Z within PRECISION of +1 or -1 is horizontal, e.g. a top
                ' face with normal (0,0,1); such faces are flattened by the overload that needs no
                ' relative axes.
                If Math.Abs(normalV1.Z - 1) < PRECISION OrElse Math.Abs(normalV1.Z + 1) < PRECISION Then
                    bFaceRevert = True
                End If
                ' A face whose relative frame cannot be built is skipped entirely and adds no
                ' area.
                Dim bGetRelativeSuccess = GetRelativeCoordinate(facei, dirVectorX, dirVectorY, originPt, vecX, vecY, xyzRef)
                If bGetRelativeSuccess Then
                    axisInfo.axisX = dirVectorX
                    axisInfo.axisY = dirVectorY
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = vecX
                    axisInfo.vectorY = vecY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef

                    ' Reset per face; each region of this face is measured in the loop below.
                    areaGraphyHatchs = Nothing

                    If bFaceRevert Then
                        TransformFaceToAreaGraphy(facei, areaGraphyHatchs)
                    Else
                        TransformFaceToAreaGraphy(facei, axisInfo, areaGraphyHatchs)
                    End If

                    If areaGraphyHatchs IsNot Nothing Then
                        For Each areaGraphyHatchi In areaGraphyHatchs
                            ' Pieces are gathered per region, so pieces in another face's frame
                            ' are not laid over this region.
                            Dim areaGraphyObjs As List(Of BasicOverObjClass1) = Nothing

                            '4. 判断碰撞体是否与表面相交来计算面积
                            GetAreaGraphyParam(areaGraphyHatchi, facei, bFaceRevert, listInterPoleTrunk, listInterPole,
                                axisInfo, 1, areaGraphyObjs)

                            GetAreaGraphyParam(areaGraphyHatchi, facei, bFaceRevert, listInterRFQPoleTrunk, listInterRFQPole,
                                axisInfo, 2, areaGraphyObjs)

                            GetAreaGraphyParam(areaGraphyHatchi, facei, bFaceRevert, listInterTWall1Trunk, listInterTWall1,
                                axisInfo, 3, areaGraphyObjs)

                            ' The second wall set and the slabs pass only their trunk lists; both
                            ' wall calls use tag 3, so pieces from either wall set end up in
                            ' interTWallModule.
                            GetAreaGraphyParam(areaGraphyHatchi, facei, bFaceRevert, listInterTWall2Trunk,
                                axisInfo, 3, areaGraphyObjs)

                            GetAreaGraphyParam(areaGraphyHatchi, facei, bFaceRevert, listInterBoardTrunk,
                                axisInfo, 4, areaGraphyObjs)

                            '5.   所有模数的面域统计
                            If areaGraphyObjs Is Nothing OrElse areaGraphyObjs.Count = 0 Then
                                Continue For
                            End If

                            ' The region itself is wrapped with tag 0 so it is the base against
                            ' which the tagged pieces (1 to 4) are overlaid.
                            Dim basicOverObjClass1 As New BasicOverObjClass1
                            basicOverObjClass1.priority = 0
                            basicOverObjClass1.obj = areaGraphyHatchi

                            Dim overlayerGraphyHatchObjs As List(Of BasicOverObjClass) = Nothing

                            '7. 返回与该面域相交、重叠的面域
                            GetModuleOverObj(basicOverObjClass1, areaGraphyObjs, overlayerGraphyHatchObjs)

                            If overlayerGraphyHatchObjs Is Nothing OrElse overlayerGraphyHatchObjs.Count = 0 Then
                                Continue For
                            End If
                            For Each basicOverObjClassj As BasicOverObjClass In overlayerGraphyHatchObjs
                                ' CalcArea is divided by 1000 twice, so a piece whose CalcArea is
                                ' 2,500,000 adds 2.5 to its category.
                                Dim area As Double = basicOverObjClassj.obj.CalcArea() / 1000 / 1000
                                ' The tag set in the GetAreaGraphyParam calls decides the total: 1
                                ' columns, 2 block equipment, 3 walls, 4 slabs; any other tag adds
                                ' nothing.
                                Select Case basicOverObjClassj.priority
                                    Case 1
                                        wallModuleInfo.interPoleModule += area
                                    Case 2
                                        wallModuleInfo.InterRFQPoleModule += area
                                    Case 3
                                        wallModuleInfo.interTWallModule += area

                                    Case 4
                                        wallModuleInfo.interBoardModule += area

                                End Select

                                ' The Contains check keeps an element that overlaps several
                                ' regions or faces from being added again, which would otherwise
                                ' fail on the duplicate key.
                                If Not col3DCheckId.Contains(basicOverObjClassj.id.ToString) Then
                                    col3DCheckId.Add(basicOverObjClassj.id, Key:=basicOverObjClassj.id.ToString())
                                End If
                            Next basicOverObjClassj
                        Next
                    End If

                End If
            Next facei

        Else
            Dim planarFace As Face = colFace(0)

            '3. 三维方法计算
            If bCalFace Then
                If listInterPole IsNot Nothing AndAlso listInterPole.Count > 0 Then
                    ' Columns are unioned first and nothing is taken away from them, so they keep
                    ' all of their overlap.
                    interPolesUnion = GetUnionSolid(listInterPole)
                    colDiff.Add(interPolesUnion)
                End If

                If listInterRFQPole IsNot Nothing AndAlso listInterRFQPole.Count > 0 Then
                    ' Each later category is reduced by every union already in colDiff, so
                    ' overlapping volume is counted once, for the earliest category: an equipment
                    ' solid half inside a column keeps only its outer half. Reordering these
                    ' blocks changes which total gets the shared volume.
                    interRFQPolesUnion = GetDifferenceSolid(GetUnionSolid(listInterRFQPole), colDiff)
                    colDiff.Add(interRFQPolesUnion)
                End If

                If listInterTWall1 IsNot Nothing AndAlso listInterTWall1.Count > 0 Then
                    interTWallsUnion1 = GetDifferenceSolid(GetUnionSolid(listInterTWall1), colDiff)
                    colDiff.Add(interTWallsUnion1)
                End If

                If listInterTWall2 IsNot Nothing AndAlso listInterTWall2.Count > 0 Then
                    interTWallsUnion2 = GetDifferenceSolid(GetUnionSolid(listInterTWall2), colDiff)
                    colDiff.Add(interTWallsUnion2)
                End If

                If listInterBoard IsNot Nothing AndAlso listInterBoard.Count > 0 Then
                    interBoardsUnion = GetDifferenceSolid(GetUnionSolid(listInterBoard), colDiff)
                    colDiff.Add(interBoardsUnion)
                End If
            End If

            ' A union left as Nothing means that category had no intersecting solids. Only
            ' colFace(0) is measured in this branch.
            wallModuleInfo.interPoleModule += GetNeedSubArea(planarFace, interPolesUnion, True)
            wallModuleInfo.InterRFQPoleModule += GetNeedSubArea(planarFace, interRFQPolesUnion, True)
            wallModuleInfo.interTWallModule += GetNeedSubArea(planarFace, interTWallsUnion1, True)
            wallModuleInfo.interTWallModule += GetNeedSubArea(planarFace, interTWallsUnion2, True)
            wallModuleInfo.interBoardModule += GetNeedSubArea(planarFace, interBoardsUnion, True)
        End If

        ' In the planar path a total stays at its starting value when no region had an overlapping
        ' piece of that category.
        Return wallModuleInfo
    End Function

#End Region


End Class
