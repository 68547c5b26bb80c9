' Measures how much of a wall's side face is covered by sloped girders and sloped boards and adds
' those areas to the caller's totals. Each intersecting collection is split into intersection and
' difference solids. A planar side face is then flattened into 2D outlines, where each element's
' overlap is tagged with a category priority and resolved by GetModuleOverObj. A non-planar face
' takes the area from GetNeedSubArea instead. Both paths end in AddErrorInfo unless an early
' Return is hit.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports CommonLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' outGirderArea and outBoardArea are only ever added to, never reset, so the caller must set
    ''' their starting values. col3DCheckId gathers the ids of every resolved overlap of any
    ''' category, not only the sloped ones.
    ''' </summary>
    Public Sub GetQQIntersectArea(ByVal curSolid As Solid, _
                                  ByVal colInterPole As Collection, ByVal colInterTWall As Collection, _
                                  ByVal colInterGirder As Collection, ByVal colInterSlopeGirder As Collection, _
                                  ByVal colInterBoard As Collection, ByVal colInterSlopeBoard As Collection, _
                                  ByRef outGirderArea As Double, ByRef outBoardArea As Double, _
                                  ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' With no sloped girders and no sloped boards there is nothing to measure, so the whole
        ' method, AddErrorInfo included, does nothing.
        If (Not colInterSlopeGirder Is Nothing AndAlso Not colInterSlopeGirder.Count = 0) OrElse _
            (Not colInterSlopeBoard Is Nothing AndAlso Not colInterSlopeBoard.Count = 0) Then
            Dim newSolid As Solid = curSolid
            Dim interSolidWall As New Collection
            '扣减墙体的实体上边段
            Dim listInterPole, listInterTWall, listInterGirder, listInterBoard, listInterSlopeGirder, listInterSlopeBoard As New List(Of SolidInfo)
            Dim listDiffPole, listDiffTWall, listDiffGirder, listDiffBoard, listDiffSlopeGirder, listDiffSlopeBoard As New List(Of SolidInfo)
            '计算所有交集扣减实体
            GetInterAndDiffSolid(newSolid, colInterPole, listInterPole, listDiffPole)
            GetInterAndDiffSolid(newSolid, colInterTWall, listInterTWall, listDiffTWall)
            GetInterAndDiffSolid(newSolid, colInterGirder, listInterGirder, listDiffGirder)
            GetInterAndDiffSolid(newSolid, colInterBoard, listInterBoard, listDiffBoard)
            '处理坡度梁板的扣减
            GetInterAndDiffSolid(newSolid, colInterSlopeGirder, listInterSlopeGirder, listDiffSlopeGirder, interSolidWall)
            GetInterAndDiffSolid(newSolid, colInterSlopeBoard, listInterSlopeBoard, listDiffSlopeBoard, interSolidWall)
            Dim allResInterSolid As New Collection
            Dim allInterPole, allInterTWall, allInterGirder, allInterBoard, allInterSlopeGirder, allInterSlopeBoard As New List(Of SolidInfo)
            Dim isFirst As Boolean = True
            Dim axisX As Line = Nothing
            Dim axisY As Line = Nothing
            Dim originPt As XYZ = Nothing
            Dim vectorX As XYZ = Nothing
            Dim vectorY As XYZ = Nothing
            Dim xRef As Double = 0
            Dim yRef As Double = 0
            Dim xyzRef As String = ""
            Dim axisInfo As New MTJClass.AxisInformation
            Dim wallSideFace As Face = CalcGeometry3D.GetWallSideFace(curEle)
            If TypeOf wallSideFace Is PlanarFace Then
                Dim flag As Boolean = False
                ' A side-face normal at the face's mid UV with Z near ±1 (for example (0,0,-1))
                ' marks a horizontal face. Such a face is flattened without the local axes, while
                ' a normal like (1,0,0) keeps flag False.
                If (Math.Abs(wallSideFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) OrElse (Math.Abs(wallSideFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                    flag = True
                End If
                ' If no local frame can be built, the method returns before AddErrorInfo and
                ' leaves the outputs unchanged.
                If Not CalcGeometry3D.GetRelativeCoordinate(wallSideFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then
                    Return
                End If
                axisInfo.axisX = axisX
                axisInfo.axisY = axisY
                axisInfo.originPt = originPt
                axisInfo.vectorX = vectorX
                axisInfo.vectorY = vectorY
                ' xRef and yRef are still 0 here; only the axes, origin, vectors and xyzRef come
                ' from GetRelativeCoordinate.
                axisInfo.yRef = yRef
                axisInfo.xRef = xRef
                axisInfo.xyzRef = xyzRef
                Dim ptInfos() As GraphicsWithHole = Nothing

                If flag Then
                    CalcTransform.TransformFaceToAreaGraphy(wallSideFace, ptInfos)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(wallSideFace, axisInfo, ptInfos)
                End If
                If ptInfos Is Nothing Then
                    Return
                End If
                '下面循环处理单个的ptinfo,只传一个
                For Each ptInfo As GraphicsWithHole In ptInfos
                    Dim allOverObjs As List(Of BasicOverObjClass1) = Nothing
                    '扣减主体的洞口    和     扣减这个洞口还剩余的实体，根据Priority排序
                    '获取放回的洞口，闭合的局部坐标系多边形，没相交包函的多边形
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffPole, listInterPole, axisInfo, 1, allOverObjs)
                    '主体相交没有包函的    和      收缩收缩的扣减实体
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffTWall, listInterTWall, axisInfo, 2, allOverObjs)
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffGirder, listInterGirder, axisInfo, 3, allOverObjs)
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffBoard, listInterBoard, axisInfo, 4, allOverObjs)
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffSlopeGirder, listInterSlopeGirder, axisInfo, 5, allOverObjs)
                    GetAreaGraphyParam(ptInfo, wallSideFace, flag, listDiffSlopeBoard, listInterSlopeBoard, axisInfo, 6, allOverObjs)
                    ' An outline with no overlaps is skipped; later outlines and AddErrorInfo still
                    ' run.
                    If allOverObjs Is Nothing OrElse allOverObjs.Count = 0 Then
                        Continue For
                    End If
                    ' The outline itself enters the resolution as priority 0, the base that the
                    ' overlaps are laid over.
                    Dim curBase As New BasicOverObjClass1
                    curBase.priority = 0
                    curBase.obj = ptInfo
                    Dim allObjs As List(Of BasicOverObjClass) = Nothing
                    GetModuleOverObj(curBase, allOverObjs, allObjs)
                    If allObjs Is Nothing OrElse allObjs.Count = 0 Then
                        Continue For
                    End If
                    For Each curOverObj As BasicOverObjClass In allObjs
                        Dim curArea As Double = curOverObj.obj.CalcArea()
                        ' Only priorities 5 and 6 change the totals. Overlaps of priority 1–4 are
                        ' only recorded by id.
                        Select Case curOverObj.priority
                            Case 5
                                outGirderArea += curArea
                            Case 6
                                outBoardArea += curArea
                        End Select
                        ' The id string is the Collection key, so checking first keeps an element
                        ' that overlaps several outlines from raising a duplicate-key error.
                        If Not col3DCheckId.Contains(curOverObj.id.ToString) Then
                            col3DCheckId.Add(curOverObj.id, curOverObj.id.ToString)
                        End If
                    Next
                Next
            Else
                ' In the non-planar path every category is intersected into interSolidWall. Only
                ' the sloped results are kept for measuring.
                If isFirst Then
                    GetInterSolid(colInterPole, newSolid, interSolidWall)
                    GetInterSolid(colInterTWall, newSolid, interSolidWall)
                    GetInterSolid(colInterGirder, newSolid, interSolidWall)
                    GetInterSolid(colInterBoard, newSolid, interSolidWall)
                    allInterSlopeGirder = GetInterSolid(colInterSlopeGirder, newSolid, interSolidWall)
                    allInterSlopeBoard = GetInterSolid(colInterSlopeBoard, newSolid, interSolidWall)
                    isFirst = False
                End If
                ' GetNeedSubArea measures the sloped intersections against the side face directly,
                ' with no 2D overlap resolution.
                outGirderArea += GetNeedSubArea(wallSideFace, allInterSlopeGirder, True)
                outBoardArea += GetNeedSubArea(wallSideFace, allInterSlopeBoard, True)

            End If
            ' Runs after either path, so it receives interSolidWall whether or not any area was
            ' added.
            AddErrorInfo(curEle, interSolidWall, calcItem)
        End If
    End Sub
End Class
