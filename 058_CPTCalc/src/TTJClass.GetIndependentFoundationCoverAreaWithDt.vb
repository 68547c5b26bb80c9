' Measures how much of a foundation solid's face area is overlapped by each category of
' neighbouring element, and can also net those overlaps out of a second face set. Neighbouring
' elements from the TXJCInterElem collections are first split, per category, into intersecting and
' non-intersecting solid lists. Each face of curFaceArr is then handled in one of two ways. Planar
' faces are flattened into 2D regions, and GetModuleOverObj resolves their overlaps, which are
' summed by priority code. Non-planar faces use solids that GetInterSolid gathers once, measured
' through GetNeedSubArea. When isAddDt is set, dtFaceArr is added into dtArea in square metres and
' the same overlaps are subtracted from it; ids of counted planar overlaps go into col3DCheckId.
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class TTJClass
    Inherits BasicClass

    '得到独立基础覆盖面积的体积
    Private Function GetIndependentFoundationCoverArea(ByVal curSolid As Solid,
                                                       ByVal curFaceArr As FaceArray,
                                                       ByVal dtFaceArr As FaceArray,
                                                       ByVal isAddDt As Boolean,
                                                       ByVal txjcInterElem As TXJCInterElem,
                                                       ByRef dtArea As Double,
                                                       ByRef col3DCheckId As Collection,
                                                       ByVal calcItem As String) As VolumeModuleInfo
        ' The returned object holds one running area total per neighbour category, fed only by
        ' curFaceArr faces; overlaps found on dtFaceArr faces never reach it and are taken off
        ' dtArea instead.
        Dim myvolumeModuleInfo As New VolumeModuleInfo      '记录体积扣减的各构件

        ' On any of these inputs the empty result is returned at once, so dtArea and col3DCheckId
        ' are left exactly as the caller passed them; dtFaceArr is not part of this check.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 OrElse txjcInterElem Is Nothing Then
            Return myvolumeModuleInfo
        End If

        ' ybSolid is the same Solid reference as curSolid, so every category below is tested
        ' against one unchanged solid.
        Dim ybSolid As Solid = curSolid                                         '要扣减的solid

        '***************************求有效的相交模块与待扣减Solid********************************************************************************************
        Dim subCol As New Collection    '需要扣减的Solid集合
        ' Starts as Nothing and is filled by AddTwoCollection from two sources, so the merged set
        ' is treated as a single category and its overlaps all land in priority 2, interMtjModule.
        Dim colIntersect As Collection = Nothing

        AddTwoCollection(txjcInterElem.colInterMtj, txjcInterElem.colInterSlabEdge, colIntersect)
        Dim interMtjIntersectSolid As New List(Of SolidInfo)    '相交的基础侧模
        Dim interMtjNoIntersectSolid As New List(Of SolidInfo)  '不相交的基础侧模
        ' Every category call receives the same subCol, so whatever these calls record accumulates
        ' across all categories until AddErrorInfo takes it at the end.
        GetInterAndDiffSolid(ybSolid, colIntersect, interMtjIntersectSolid, interMtjNoIntersectSolid, subCol)

        Dim interZJIntersectSolid As New List(Of SolidInfo)    '相交的柱墩
        Dim interZJNoIntersectSolid As New List(Of SolidInfo)  '不相交的柱墩
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterZJ, interZJIntersectSolid, interZJNoIntersectSolid, subCol)  '得到相交柱墩

        Dim interDlctIntersectSolid As New List(Of SolidInfo)       '相交的垫层
        Dim interDlctNoIntersectSolid As New List(Of SolidInfo)  '不相交的垫层
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterDLJC, interDlctIntersectSolid, interDlctNoIntersectSolid, subCol)

        Dim interZDIntersectSolid As New List(Of SolidInfo)        '相交的柱帽
        Dim interZDNoIntersectSolid As New List(Of SolidInfo)  '不相交的柱帽
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterZD, interZDIntersectSolid, interZDNoIntersectSolid, subCol)

        Dim interJsjIntersectSolid As New List(Of SolidInfo)        '相交的斜坡
        Dim interJsjNoIntersectSolid As New List(Of SolidInfo)  '不相交的斜坡
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterJSJ, interJsjIntersectSolid, interJsjNoIntersectSolid, subCol)

        '承台的体积一定扣除   首先计算出承台体积
        Dim interjiaochengIntersectSolid As New List(Of SolidInfo)                  '相交的承台
        Dim interjiaochengNoIntersectSolid As New List(Of SolidInfo)                '不相交的承台
        ' The category order here has no effect on the sums, because each category later reports
        ' its own priority code; the order only fixes the order in which entries reach subCol.
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterJCL, interjiaochengIntersectSolid, interjiaochengNoIntersectSolid, subCol)
        Dim txjcIntersectSolid As New List(Of SolidInfo)                        '相交的筒形基础
        Dim txjcNoIntersectSolid As New List(Of SolidInfo)                '不相交的筒形基础
        ' Two separate tube-foundation collections are split independently, but both map to
        ' priority 7 below, so their overlaps share interTXJCModule.
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterTXJC1, txjcIntersectSolid, txjcNoIntersectSolid, subCol)

        Dim botxjcIntersectSolid As New List(Of SolidInfo)                        '相交的筒形基础
        Dim botxjcNoIntersectSolid As New List(Of SolidInfo)                '不相交的筒形基础
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterTXJC2, botxjcIntersectSolid, botxjcNoIntersectSolid, subCol)


        Dim interKjzIntersectSolid As New List(Of SolidInfo)        '相交的空心砖
        Dim interKjzNoIntersectSolid As New List(Of SolidInfo)  '不相交的空心砖
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterKJZ, interKjzIntersectSolid, interKjzNoIntersectSolid, subCol)

        Dim interQzIntersectSolid As New List(Of SolidInfo)        '相交的墙柱
        Dim interQzNoIntersectSolid As New List(Of SolidInfo)  '不相交的墙柱
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterQZ, interQzIntersectSolid, interQzNoIntersectSolid, subCol)

        '梁
        Dim interGirderIntersectSolid As New List(Of SolidInfo)        '相交的梁
        Dim interGirderNoIntersectSolid As New List(Of SolidInfo)  '不相交的梁
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterGirder, interGirderIntersectSolid, interGirderNoIntersectSolid, subCol)

        Dim interLLIntersectSolid As New List(Of SolidInfo)        '相交的栏栏
        Dim interLLNoIntersectSolid As New List(Of SolidInfo)  '不相交的栏栏
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterLL, interLLIntersectSolid, interLLNoIntersectSolid, subCol)

        Dim interTQIntersectSolid As New List(Of SolidInfo)        '相交的台阶
        Dim interTQNoIntersectSolid As New List(Of SolidInfo)  '不相交的台阶
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterTQ, interTQIntersectSolid, interTQNoIntersectSolid, subCol)

        '新添加的模块
        Dim interXJBIntersectSolid As New List(Of SolidInfo)
        Dim interXJBNoIntersectSolid As New List(Of SolidInfo)
        ' These three later categories are passed into the region step only through their
        ' non-intersecting lists, and use priorities 13, 14 and 15.
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterXJB, interXJBIntersectSolid, interXJBNoIntersectSolid, subCol)

        Dim interDcIntersectSolid As New List(Of SolidInfo)
        Dim interDcNoIntersectSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterDC, interDcIntersectSolid, interDcNoIntersectSolid, subCol)

        Dim interZmIntersectSolid As New List(Of SolidInfo)
        Dim interZmNoIntersectSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(ybSolid, txjcInterElem.colInterZM, interZmIntersectSolid, interZmNoIntersectSolid, subCol)

        '****************************************************end************************************************************************************


        '*************************************求与每个面相交的所有相交信息******************************************************************************
        Dim originAxisX As Autodesk.Revit.DB.Line = Nothing
        Dim originAxisY As Autodesk.Revit.DB.Line = Nothing
        Dim originPt As Autodesk.Revit.DB.XYZ = Nothing                '转换CS的原点在世界坐标系中的坐标
        Dim relXVector As Autodesk.Revit.DB.XYZ = Nothing            '转换CS的X轴方向
        Dim relYVector As Autodesk.Revit.DB.XYZ = Nothing            '转换CS的Y轴方向
        ' Neither disZ nor disXY is assigned again, so xRef and yRef in curAxisInfo are always 0.
        Dim disZ As Double = 0
        Dim disXY As Double = 0
        Dim originXYZ As String = ""

        ' A single instance is reused for every face of both loops; each successful
        ' GetRelativeCoordinate call overwrites all of its fields before the face is transformed.
        Dim curAxisInfo As New MTJClass.AxisInformation                '转化之后坐标系的信息
        Dim curErrEle As New Collection  '记体与构件求交后不为空且不是构件本身或与其重合的错误

        '要减的Face若为顶面和低面，需用FaceArray的Face替换之
        Dim interMtjIntersectSolid1 As New List(Of SolidInfo)    '相交的基础侧模
        Dim interDlctIntersectSolid1 As New List(Of SolidInfo)       '相交的垫层
        Dim interZDIntersectSolid1 As New List(Of SolidInfo)        '相交的柱帽
        Dim interJsjIntersectSolid1 As New List(Of SolidInfo)        '相交的斜坡
        Dim interjiaochengIntersectSolid1 As New List(Of SolidInfo)                  '相交的承台
        Dim txjcIntersectSolid1 As New List(Of SolidInfo)                        '相交的筒形基础
        Dim botxjcIntersectSolid1 As New List(Of SolidInfo)                        '相交的筒形基础
        Dim interKjzIntersectSolid1 As New List(Of SolidInfo)        '相交的空心砖
        Dim interQzIntersectSolid1 As New List(Of SolidInfo)        '相交的墙柱
        Dim interGirderIntersectSolid1 As New List(Of SolidInfo)        '相交的梁
        Dim interLLIntersectSolid1 As New List(Of SolidInfo)        '相交的栏栏
        Dim interTQIntersectSolid1 As New List(Of SolidInfo)        '相交的台阶
        Dim interXJBIntersectSolid1 As New List(Of SolidInfo)
        Dim interOtherIntersectSolid1 As New List(Of SolidInfo)
        Dim interDcIntersectSolid1 As New List(Of SolidInfo)
        Dim interZmIntersectSolid1 As New List(Of SolidInfo)
        Dim interZJIntersectSolid1 As New List(Of SolidInfo)    '相交的柱墩
        ' Shared by both face loops, so the non-planar solid lists are built at most once per
        ' call, by whichever non-planar face is met first, even if that face belongs to dtFaceArr.
        Dim canAdd As Boolean = True

        For Each pFacel As Face In curFaceArr
            If TypeOf pFacel Is PlanarFace Then
                Dim isEreaF As Boolean = False
                ' For a planar face the normal is the same everywhere, so sampling it at (0.5,
                ' 0.5) is enough. A Z component within PRECISION of +1 or -1 marks a horizontal
                ' top or bottom face. Example: a normal of (0, 0, -1) gives |-1 + 1| = 0 and sets
                ' the flag, while a wall normal of (1, 0, 0) leaves both differences at 1 and
                ' clears it.
                If Math.Abs(pFacel.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(pFacel.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isEreaF = True
                End If
                ' When no local frame can be built the face is skipped entirely and adds nothing
                ' to any category.
                If CalcGeometry3D.GetRelativeCoordinate(pFacel, originAxisX, originAxisY, originPt, relXVector, relYVector, originXYZ) Then
                    curAxisInfo.axisX = originAxisX
                    curAxisInfo.axisY = originAxisY
                    curAxisInfo.originPt = originPt
                    curAxisInfo.vectorX = relXVector
                    curAxisInfo.vectorY = relYVector
                    curAxisInfo.yRef = disXY
                    curAxisInfo.xRef = disZ
                    curAxisInfo.xyzRef = originXYZ

                    '用GraphData点集记录每个Face的CS转换信息
                    Dim groupData As CptLib.GraphicsWithHole() = Nothing
                    ' Horizontal faces are flattened directly, without the local frame; sloped and
                    ' vertical faces need curAxisInfo to map them into 2D.
                    If isEreaF Then
                        CalcTransform.TransformFaceToAreaGraphy(pFacel, groupData)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(pFacel, curAxisInfo, groupData)
                    End If
                    ' A face that yields no regions contributes nothing, with no error raised
                    ' here.
                    If Not groupData Is Nothing Then
                        For Each item As CptLib.GraphicsWithHole In groupData
                            '新添加的处理模块
                            Dim colOverObjList As List(Of BasicOverObjClass1) = Nothing

                            ' The first seven calls pass both the non-intersecting and the
                            ' intersecting list of their category. The remaining calls use the
                            ' overload that takes only the non-intersecting list. The last
                            ' argument is the priority code that later picks the total to add to.
                            GetAreaGraphyParam(item, pFacel, isEreaF, interZJNoIntersectSolid, interZJIntersectSolid, curAxisInfo, 1, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interMtjNoIntersectSolid, interMtjIntersectSolid, curAxisInfo, 2, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interDlctNoIntersectSolid, interDlctIntersectSolid, curAxisInfo, 3, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interZDNoIntersectSolid, interZDIntersectSolid, curAxisInfo, 4, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interJsjNoIntersectSolid, interJsjIntersectSolid, curAxisInfo, 5, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interjiaochengNoIntersectSolid, interjiaochengIntersectSolid, curAxisInfo, 6, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, txjcNoIntersectSolid, txjcIntersectSolid, curAxisInfo, 7, colOverObjList)

                            ' Priority 7 is reused here, so overlaps from the second
                            ' tube-foundation set are added to the same interTXJCModule total as
                            ' the first.
                            GetAreaGraphyParam(item, pFacel, isEreaF, botxjcNoIntersectSolid, curAxisInfo, 7, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interKjzNoIntersectSolid, curAxisInfo, 8, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interQzNoIntersectSolid, curAxisInfo, 9, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interGirderNoIntersectSolid, curAxisInfo, 10, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interTQNoIntersectSolid, curAxisInfo, 12, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interLLNoIntersectSolid, curAxisInfo, 11, colOverObjList)

                            GetAreaGraphyParam(item, pFacel, isEreaF, interXJBNoIntersectSolid, curAxisInfo, 13, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interDcNoIntersectSolid, curAxisInfo, 14, colOverObjList)
                            GetAreaGraphyParam(item, pFacel, isEreaF, interZmNoIntersectSolid, curAxisInfo, 15, colOverObjList)

                            '获取有效的柱墩
                            If Not colOverObjList Is Nothing AndAlso colOverObjList.Count <> 0 Then

                                ' Wraps the region itself with priority 0 as the base object for
                                ' GetModuleOverObj. Priority 0 has no Case below, so the region's
                                ' own area is never added to any total.
                                Dim curOverObjClass As New BasicOverObjClass1
                                curOverObjClass.priority = 0
                                curOverObjClass.obj = item

                                Dim newColOverObjList As List(Of BasicOverObjClass) = Nothing
                                ' GetModuleOverObj produces newColOverObjList, which holds the
                                ' overlap pieces that are measured. Only the priority on each
                                ' piece decides which total it reaches.
                                GetModuleOverObj(curOverObjClass, colOverObjList, newColOverObjList)

                                '进行计算
                                If Not newColOverObjList Is Nothing AndAlso newColOverObjList.Count <> 0 Then
                                    For Each item1 As BasicOverObjClass In newColOverObjList
                                        ' CalcArea is divided by one million, which is the
                                        ' square-millimetre to square-metre step. Example: a piece
                                        ' with CalcArea 2,500,000 adds 2.5 to its category.
                                        Dim curArea As Double = item1.obj.CalcArea / 1000 / 1000
                                        ' A priority outside 1 to 15 matches no Case, so its area
                                        ' is dropped silently, though its id is still recorded
                                        ' below.
                                        Select Case item1.priority
                                            Case 1
                                                myvolumeModuleInfo.interZJModule += curArea
                                            Case 2
                                                myvolumeModuleInfo.interMtjModule += curArea
                                            Case 3
                                                myvolumeModuleInfo.interDlctModule += curArea
                                            Case 4
                                                myvolumeModuleInfo.interZDModule += curArea
                                            Case 5
                                                myvolumeModuleInfo.interJsjModule += curArea
                                            Case 6
                                                myvolumeModuleInfo.interJCLModule += curArea
                                            Case 7
                                                myvolumeModuleInfo.interTXJCModule += curArea
                                            Case 8
                                                myvolumeModuleInfo.interKJZModule += curArea
                                            Case 9
                                                myvolumeModuleInfo.interQZModule += curArea
                                            Case 10
                                                myvolumeModuleInfo.interGirderModule += curArea
                                            Case 11
                                                myvolumeModuleInfo.interLLModule += curArea
                                            Case 12
                                                myvolumeModuleInfo.interTQModule += curArea
                                            Case 13
                                                myvolumeModuleInfo.interXJBModule += curArea
                                            Case 14
                                                myvolumeModuleInfo.interDcModule += curArea
                                            Case 15
                                                myvolumeModuleInfo.interZMModule += curArea
                                        End Select
                                        ' Collection.Add throws on a key that already exists, so
                                        ' the Contains test keeps an element that overlaps several
                                        ' regions or faces at a single entry keyed by its id text.
                                        If Not col3DCheckId.Contains(item1.id.ToString) Then
                                            col3DCheckId.Add(item1.id, item1.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' Non-planar faces are not flattened; their overlaps come from intersecting solids
                ' instead. Those lists are built only on the first such face.
                If canAdd Then
                    ' Each assignment replaces the list declared earlier, and the same subCol goes
                    ' to every call, as in the splitting step.
                    interZJIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZJ, ybSolid, subCol)    '相交的柱墩
                    interMtjIntersectSolid1 = GetInterSolid(colIntersect, ybSolid, subCol)    '相交的基础侧模
                    interDlctIntersectSolid1 = GetInterSolid(txjcInterElem.colInterDLJC, ybSolid, subCol)       '相交的垫层
                    interZDIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZD, ybSolid, subCol)        '相交的柱帽
                    interJsjIntersectSolid1 = GetInterSolid(txjcInterElem.colInterJSJ, ybSolid, subCol)        '相交的斜坡
                    interjiaochengIntersectSolid1 = GetInterSolid(txjcInterElem.colInterJCL, ybSolid, subCol)                  '相交的承台
                    txjcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTXJC1, ybSolid, subCol)                        '相交的筒形基础
                    botxjcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTXJC2, ybSolid, subCol)                        '相交的筒形基础
                    interKjzIntersectSolid1 = GetInterSolid(txjcInterElem.colInterKJZ, ybSolid, subCol)        '相交的空心砖
                    interQzIntersectSolid1 = GetInterSolid(txjcInterElem.colInterQZ, ybSolid, subCol)        '相交的墙柱
                    interGirderIntersectSolid1 = GetInterSolid(txjcInterElem.colInterGirder, ybSolid, subCol)        '相交的梁
                    interLLIntersectSolid1 = GetInterSolid(txjcInterElem.colInterLL, ybSolid, subCol)        '相交的栏栏
                    interTQIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTQ, ybSolid, subCol)        '相交的台阶
                    interXJBIntersectSolid1 = GetInterSolid(txjcInterElem.colInterXJB, ybSolid, subCol)
                    interDcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterDC, ybSolid, subCol)
                    interZmIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZM, ybSolid, subCol)
                    ' After this, every later non-planar face, in this loop or in the dtFaceArr
                    ' loop, reuses these same lists without recomputing them.
                    canAdd = False
                End If
                '计算该面需要扣减的体积
                myvolumeModuleInfo.interZJModule += GetNeedSubArea(pFacel, interZJIntersectSolid1, True)
                ' Each category gets GetNeedSubArea for this face against its own solid list; the
                ' result is added as returned, with no unit conversion here, unlike the CalcArea
                ' branch.
                myvolumeModuleInfo.interMtjModule += GetNeedSubArea(pFacel, interMtjIntersectSolid1, True)
                myvolumeModuleInfo.interDlctModule += GetNeedSubArea(pFacel, interDlctIntersectSolid1, True)
                myvolumeModuleInfo.interZDModule += GetNeedSubArea(pFacel, interZDIntersectSolid1, True)
                myvolumeModuleInfo.interJsjModule += GetNeedSubArea(pFacel, interJsjIntersectSolid1, True)
                myvolumeModuleInfo.interJCLModule += GetNeedSubArea(pFacel, interjiaochengIntersectSolid1, True)
                ' Both tube-foundation lists add into interTXJCModule, which matches the shared
                ' priority 7 on the planar path.
                myvolumeModuleInfo.interTXJCModule += GetNeedSubArea(pFacel, txjcIntersectSolid1, True)
                myvolumeModuleInfo.interTXJCModule += GetNeedSubArea(pFacel, botxjcIntersectSolid1, True)
                myvolumeModuleInfo.interKJZModule += GetNeedSubArea(pFacel, interKjzIntersectSolid1, True)
                myvolumeModuleInfo.interQZModule += GetNeedSubArea(pFacel, interQzIntersectSolid1, True)
                myvolumeModuleInfo.interGirderModule += GetNeedSubArea(pFacel, interGirderIntersectSolid1, True)
                myvolumeModuleInfo.interLLModule += GetNeedSubArea(pFacel, interLLIntersectSolid1, True)
                myvolumeModuleInfo.interTQModule += GetNeedSubArea(pFacel, interTQIntersectSolid1, True)
                myvolumeModuleInfo.interXJBModule += GetNeedSubArea(pFacel, interXJBIntersectSolid1, True)
                myvolumeModuleInfo.interDcModule += GetNeedSubArea(pFacel, interDcIntersectSolid1, True)
                myvolumeModuleInfo.interZMModule += GetNeedSubArea(pFacel, interZmIntersectSolid1, True)
            End If
        Next

        ' dtFaceArr is only read when isAddDt is True.
        If isAddDt Then
            '从地砼加进来
            For Each pFacel As Face In dtFaceArr
                ' Face.Area is in Revit's internal square feet, and multiplying by 0.3048 twice
                ' converts it to square metres. Example: 10 ft² × 0.09290304 ≈ 0.929 m². dtArea is
                ' never reset, so the total builds on the caller's value.
                dtArea = dtArea + pFacel.Area * 0.3048 * 0.3048

                ' Planar dt faces go through the same flattening and region steps as curFaceArr
                ' faces, reusing curAxisInfo.
                If TypeOf pFacel Is PlanarFace Then
                    Dim isEreaF As Boolean = False
                    If Math.Abs(pFacel.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(pFacel.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isEreaF = True
                    End If
                    ' If no frame is found, the face's full area stays in dtArea, because it was
                    ' already added above and nothing is subtracted.
                    If CalcGeometry3D.GetRelativeCoordinate(pFacel, originAxisX, originAxisY, originPt, relXVector, relYVector, originXYZ) Then
                        curAxisInfo.axisX = originAxisX
                        curAxisInfo.axisY = originAxisY
                        curAxisInfo.originPt = originPt
                        curAxisInfo.vectorX = relXVector
                        curAxisInfo.vectorY = relYVector
                        curAxisInfo.yRef = disXY
                        curAxisInfo.xRef = disZ
                        curAxisInfo.xyzRef = originXYZ

                        '用GraphData点集记录每个Face的CS转换信息
                        Dim groupData As CptLib.GraphicsWithHole() = Nothing
                        If isEreaF Then
                            CalcTransform.TransformFaceToAreaGraphy(pFacel, groupData)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(pFacel, curAxisInfo, groupData)
                        End If
                        If Not groupData Is Nothing Then
                            For Each item As CptLib.GraphicsWithHole In groupData
                                '新添加的处理模块
                                Dim colOverObjList As List(Of BasicOverObjClass1) = Nothing

                                ' These calls use the same category lists and priority codes as
                                ' the first loop. Here the priorities serve only to group
                                ' candidates, since no category totals are updated.
                                GetAreaGraphyParam(item, pFacel, isEreaF, interZJNoIntersectSolid, interZJIntersectSolid, curAxisInfo, 1, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interMtjNoIntersectSolid, interMtjIntersectSolid, curAxisInfo, 2, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interDlctNoIntersectSolid, interDlctIntersectSolid, curAxisInfo, 3, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interZDNoIntersectSolid, interZDIntersectSolid, curAxisInfo, 4, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interJsjNoIntersectSolid, interJsjIntersectSolid, curAxisInfo, 5, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interjiaochengNoIntersectSolid, interjiaochengIntersectSolid, curAxisInfo, 6, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, txjcNoIntersectSolid, txjcIntersectSolid, curAxisInfo, 7, colOverObjList)

                                GetAreaGraphyParam(item, pFacel, isEreaF, botxjcNoIntersectSolid, curAxisInfo, 7, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interKjzNoIntersectSolid, curAxisInfo, 8, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interQzNoIntersectSolid, curAxisInfo, 9, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interGirderNoIntersectSolid, curAxisInfo, 10, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interLLNoIntersectSolid, curAxisInfo, 11, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interTQNoIntersectSolid, curAxisInfo, 12, colOverObjList)

                                GetAreaGraphyParam(item, pFacel, isEreaF, interXJBNoIntersectSolid, curAxisInfo, 13, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interDcNoIntersectSolid, curAxisInfo, 14, colOverObjList)
                                GetAreaGraphyParam(item, pFacel, isEreaF, interZmNoIntersectSolid, curAxisInfo, 15, colOverObjList)

                                '获取有效的柱墩
                                If Not colOverObjList Is Nothing AndAlso colOverObjList.Count <> 0 Then

                                    Dim curOverObjClass As New BasicOverObjClass1
                                    curOverObjClass.priority = 0
                                    curOverObjClass.obj = item

                                    Dim newColOverObjList As List(Of BasicOverObjClass) = Nothing
                                    GetModuleOverObj(curOverObjClass, colOverObjList, newColOverObjList)

                                    '进行计算
                                    If Not newColOverObjList Is Nothing AndAlso newColOverObjList.Count <> 0 Then
                                        For Each item1 As BasicOverObjClass In newColOverObjList
                                            Dim curArea As Double = item1.obj.CalcArea / 1000 / 1000

                                            ' Every overlap piece is taken off the dt total,
                                            ' whatever its priority. Example: a 0.929 m² face with
                                            ' one 0.25 m² overlap leaves a net 0.679 m² for that
                                            ' face.
                                            dtArea = dtArea - curArea

                                            ' Ids found on dt faces go into the same col3DCheckId,
                                            ' with the same guard against a duplicate key.
                                            If Not col3DCheckId.Contains(item1.id.ToString) Then
                                                col3DCheckId.Add(item1.id, item1.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' canAdd may already be False from a non-planar face in the first loop, in
                    ' which case the lists built there are reused as they are.
                    If canAdd Then
                        interZJIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZJ, ybSolid, subCol)    '相交的柱墩
                        interMtjIntersectSolid1 = GetInterSolid(colIntersect, ybSolid, subCol)    '相交的基础侧模
                        interDlctIntersectSolid1 = GetInterSolid(txjcInterElem.colInterDLJC, ybSolid, subCol)       '相交的垫层
                        interZDIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZD, ybSolid, subCol)        '相交的柱帽
                        interJsjIntersectSolid1 = GetInterSolid(txjcInterElem.colInterJSJ, ybSolid, subCol)        '相交的斜坡
                        interjiaochengIntersectSolid1 = GetInterSolid(txjcInterElem.colInterJCL, ybSolid, subCol)                  '相交的承台
                        txjcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTXJC1, ybSolid, subCol)                        '相交的筒形基础
                        botxjcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTXJC2, ybSolid, subCol)                        '相交的筒形基础
                        interKjzIntersectSolid1 = GetInterSolid(txjcInterElem.colInterKJZ, ybSolid, subCol)        '相交的空心砖
                        interQzIntersectSolid1 = GetInterSolid(txjcInterElem.colInterQZ, ybSolid, subCol)        '相交的墙柱
                        interGirderIntersectSolid1 = GetInterSolid(txjcInterElem.colInterGirder, ybSolid, subCol)        '相交的梁
                        interLLIntersectSolid1 = GetInterSolid(txjcInterElem.colInterLL, ybSolid, subCol)        '相交的栏栏
                        interTQIntersectSolid1 = GetInterSolid(txjcInterElem.colInterTQ, ybSolid, subCol)        '相交的台阶
                        interXJBIntersectSolid1 = GetInterSolid(txjcInterElem.colInterXJB, ybSolid, subCol)
                        interDcIntersectSolid1 = GetInterSolid(txjcInterElem.colInterDC, ybSolid, subCol)
                        interZmIntersectSolid1 = GetInterSolid(txjcInterElem.colInterZM, ybSolid, subCol)
                        canAdd = False
                    End If

                    ' On non-planar dt faces, every category's GetNeedSubArea result is subtracted
                    ' from dtArea rather than added to a category total.
                    dtArea = dtArea - GetNeedSubArea(pFacel, interZJIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interMtjIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interDlctIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interZDIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interJsjIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interjiaochengIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, txjcIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, botxjcIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interKjzIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interQzIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interGirderIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interLLIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interTQIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interXJBIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interDcIntersectSolid1, True)
                    dtArea = dtArea - GetNeedSubArea(pFacel, interZmIntersectSolid1, True)
                End If
            Next
        End If
        '**************************************************end*************************************************************************************


        '返回错误至主程序，并提示构件ID与计算项
        AddErrorInfo(curEle, subCol, calcItem)

        ' By this point AddErrorInfo has received the class-level curEle, the subCol gathered
        ' across both loops, and calcItem. The returned totals cover curFaceArr only, while dtArea
        ' has been updated through its ByRef parameter.
        Return myvolumeModuleInfo
    End Function
End Class
