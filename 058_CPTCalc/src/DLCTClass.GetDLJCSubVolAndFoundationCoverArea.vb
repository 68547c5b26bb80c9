' Works out how much an isolated-foundation solid overlaps other groups of elements, as volumes
' and as covered face area, and stores each group's share in its own field of a VolumeModuleInfo.
' GetDLJCSubVol intersects the solid with each group's collection and scales each volume down by
' 1000 three times. GetIndependentFoundationCoverArea first splits each group into intersecting
' and differing solids. It then walks the solid's faces: planar faces are turned into 2D graphics
' and overlaps are resolved by a priority number per group, while other faces use intersection
' solids computed once. Geometry errors from every call go into one collection, which is reported
' against the class-level curEle at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports CptLib

Partial Public Class DLCTClass
    Inherits BasicClass
#Region "独立基础"

    ''' <summary>
    ''' 获得独立基础的扣减体积
    ''' </summary>
    Public Function GetDLJCSubVol(ByVal curSolid As Solid,
                                  ByVal colInterZj As Collection,
                                  ByVal colInterMTJ As Collection,
                                  ByVal colInterDLJC1 As Collection,
                                  ByVal colInterDLJC As Collection,
                                  ByVal colInterJSJ As Collection,
                                  ByVal colInterKJZ As Collection,
                                  ByVal colInterQZ As Collection,
                                  ByVal colInterGirder As Collection,
                                  ByVal colInterLL As Collection,
                                  ByVal colInterTQ As Collection,
                                  ByVal colInterXJB As Collection,
                                  ByVal isDedjsj As Boolean,
                                  ByVal isDedJsjHole As Boolean,
                                  ByVal colInterJCL As Collection,
                                  ByVal colInterTXJC As Collection,
                                  ByVal colInterDc As Collection,
                                  ByVal colInterZM As Collection,
                                  ByRef col3DCheckId As Collection,
                                  ByVal CalcItem As String) As VolumeModuleInfo
        ' Every field keeps its default value, so both early returns give back a result that adds
        ' nothing to the caller's totals.
        Dim curVolumeCT As New VolumeModuleInfo
        '判断是否为空
        If curSolid Is Nothing Then
            Return curVolumeCT
        End If
        ' Returns before any geometry work when every group is Nothing or empty. colInterJSJ is
        ' part of this test even when both JSJ flags are False, so JSJ elements alone still let
        ' the method run, and it then returns zeros.
        If (colInterZj Is Nothing OrElse colInterZj.Count = 0) AndAlso
           (colInterMTJ Is Nothing OrElse colInterMTJ.Count = 0) AndAlso
           (colInterDLJC1 Is Nothing OrElse colInterDLJC1.Count = 0) AndAlso
           (colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0) AndAlso
           (colInterJCL Is Nothing OrElse colInterJCL.Count = 0) AndAlso
           (colInterTXJC Is Nothing OrElse colInterTXJC.Count = 0) AndAlso
           (colInterDc Is Nothing OrElse colInterDc.Count = 0) AndAlso
           (colInterKJZ Is Nothing OrElse colInterKJZ.Count = 0) AndAlso
           (colInterQZ Is Nothing OrElse colInterQZ.Count = 0) AndAlso
           (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso
           (colInterLL Is Nothing OrElse colInterLL.Count = 0) AndAlso
           (colInterTQ Is Nothing OrElse colInterTQ.Count = 0) AndAlso
           (colInterXJB Is Nothing OrElse colInterXJB.Count = 0) AndAlso
           (colInterZM Is Nothing OrElse colInterZM.Count = 0) AndAlso
           (colInterDLJC Is Nothing OrElse colInterDLJC.Count = 0) Then
            Return curVolumeCT
        End If

        ' One solid and one error collection are shared by every intersection call below, so
        ' errors from all groups pile up in colErrorRst and are reported together.
        Dim tempSolid As Solid = curSolid
        Dim colErrorRst As New Collection
        ' Each raw volume is divided by 1000 three times; for example, 2,500,000,000 becomes 2.5.
        curVolumeCT.interZJVol = GetIntersectVolume(colInterZj, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interMtjVol = GetIntersectVolume(colInterMTJ, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interDlctVol = GetIntersectVolume(colInterDLJC1, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Two groups feed interDlctVol. colInterDLJC1 goes through GetIntersectVolume and
        ' colInterDLJC through the JSJ-hole variant, and the second result is added on, so 0.3 and
        ' 0.2 give 0.5.
        curVolumeCT.interDlctVol += GetIntersectVolumeJSJHole(colInterDLJC, tempSolid, colErrorRst, col3DCheckId) / 1000 / 1000 / 1000
        ' The two flags are independent and both read colInterJSJ. With both True the same
        ' elements are measured twice, once into interJsjVol and once into interJsjHoleVol.
        If isDedjsj Then
            curVolumeCT.interJsjVol = GetIntersectVolume(colInterJSJ, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        End If
        If isDedJsjHole Then
            curVolumeCT.interJsjHoleVol = GetIntersectVolumeJSJHole(colInterJSJ, tempSolid, colErrorRst, col3DCheckId) / 1000 / 1000 / 1000
        End If
        curVolumeCT.interJCLVol = GetIntersectVolume(colInterJCL, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interTXJCVol = GetIntersectVolume(colInterTXJC, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interKJZVol = GetIntersectVolume(colInterKJZ, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interQZVol = GetIntersectVolume(colInterQZ, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interGirderVol = GetIntersectVolume(colInterGirder, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interLLVol = GetIntersectVolume(colInterLL, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interTQVol = GetIntersectVolume(colInterTQ, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interXJBVol = GetIntersectVolume(colInterXJB, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interDcVol = GetIntersectVolume(colInterDc, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        curVolumeCT.interZMVol = GetIntersectVolume(colInterZM, tempSolid, colErrorRst, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Errors are reported only after all groups have been intersected, so one failing group
        ' does not stop the others from being measured.
        AddErrorInfo(curEle, colErrorRst, CalcItem)
        Return curVolumeCT
    End Function

    ''' <summary>
    ''' 获得脚印的覆盖面积
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea(ByVal curSolid As Solid,
                                                       ByVal curFaceArr As FaceArray,
                                                       ByVal dljcInterElem As DLCTClass.DLJCInterElem,
                                                       ByRef col3DCheckId As Collection,
                                                       ByVal calcItem As String) As VolumeModuleInfo
        ' Empty result for a missing solid, a missing or empty face array, or missing element
        ' groups.
        Dim curVolumeCT As New VolumeModuleInfo
        '判断是否为空 
        If (curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 OrElse dljcInterElem Is Nothing) Then
            Return curVolumeCT
        End If

        Dim tempSolid As Solid = curSolid
        Dim colErrorRst As New Collection
        ' AddTwoCollection puts colInterMtj and colInterSlabEdge together into this variable,
        ' which starts as Nothing, and the merged set is then handled as the single group with
        ' priority 2.
        Dim cocolInterMtjSubSlabEdge As Collection = Nothing
        '构件并集
        AddTwoCollection(dljcInterElem.colInterMtj, dljcInterElem.colInterSlabEdge, cocolInterMtjSubSlabEdge)
        '计算扣减
        Dim list1 As New List(Of SolidInfo)
        Dim colInterZJ As New List(Of SolidInfo)
        Dim colDiffZJ As New List(Of SolidInfo)
        ' Each GetInterAndDiffSolid call fills two fresh lists from one group: the intersecting
        ' solids and the differing solids. Every later planar-face call for that group reads these
        ' lists.
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterZj, colInterZJ, colDiffZJ, colErrorRst, False)
        Dim list2 As New List(Of SolidInfo)
        Dim colInterMtjSubSlabEdge As New List(Of SolidInfo)
        Dim colDiffMtjSubSlabEdge As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, cocolInterMtjSubSlabEdge, colInterMtjSubSlabEdge, colDiffMtjSubSlabEdge, colErrorRst, False)
        Dim list3 As New List(Of SolidInfo)
        Dim colInterDLJC1 As New List(Of SolidInfo)
        Dim colDiffDLJC1 As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterDLJC1, colInterDLJC1, colDiffDLJC1, colErrorRst, False)
        Dim list4 As New List(Of SolidInfo)
        Dim colInterDLJC2 As New List(Of SolidInfo)
        Dim colDiffDLJC2 As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterDLJC2, colInterDLJC2, colDiffDLJC2, colErrorRst, False)
        Dim list5 As New List(Of SolidInfo)
        Dim colInterZD As New List(Of SolidInfo)
        Dim colDiffZD As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterZD, colInterZD, colDiffZD, colErrorRst, False)
        Dim list6 As New List(Of SolidInfo)
        Dim colInterJSJ As New List(Of SolidInfo)
        Dim colDiffJSJ As New List(Of SolidInfo)
        ' JSJ elements use the separate GetInterAndDiffSolidJSJ routine instead of the general
        ' one.
        GetInterAndDiffSolidJSJ(tempSolid, dljcInterElem.colInterJSJ, colInterJSJ, colDiffJSJ, colErrorRst, False)
        Dim list7 As New List(Of SolidInfo)
        Dim colInterJCL As New List(Of SolidInfo)
        Dim colDiffJCL As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterJCL, colInterJCL, colDiffJCL, colErrorRst, False)
        Dim list8 As New List(Of SolidInfo)
        Dim colInterTXJC As New List(Of SolidInfo)
        Dim colDiffTXJC As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterTXJC, colInterTXJC, colDiffTXJC, colErrorRst, False)
        Dim colInterKJZ As New List(Of SolidInfo)
        Dim colDiffKJZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterKJZ, colInterKJZ, colDiffKJZ, colErrorRst, False)
        Dim colInterQZ As New List(Of SolidInfo)
        Dim colDiffQZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterQZ, colInterQZ, colDiffQZ, colErrorRst, False)
        Dim colInterGirder As New List(Of SolidInfo)
        Dim colDiffGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterGirder, colInterGirder, colDiffGirder, colErrorRst, False)
        Dim colInterLL As New List(Of SolidInfo)
        Dim colDiffLL As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterLL, colInterLL, colDiffLL, colErrorRst, False)
        Dim colInterTQ As New List(Of SolidInfo)
        Dim colDiffTQ As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterTQ, colInterTQ, colDiffTQ, colErrorRst, False)
        Dim colInterXJB As New List(Of SolidInfo)
        Dim colDiffXJB As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterXJB, colInterXJB, colDiffXJB, colErrorRst, False)

        Dim list15 As New List(Of SolidInfo)
        Dim colInterDc As New List(Of SolidInfo)
        Dim colDiffDC As New List(Of SolidInfo)
        ' The DC and ZM groups are split the same way and later get priorities 14 and 15.
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterDC, colInterDc, colDiffDC, colErrorRst, False)
        Dim list16 As New List(Of SolidInfo)
        Dim colInterZM As New List(Of SolidInfo)
        Dim colDiffZM As New List(Of SolidInfo)
        GetInterAndDiffSolid(tempSolid, dljcInterElem.colInterZM, colInterZM, colDiffZM, colErrorRst, False)


        ' These lists, together with list1 to list8, list15 and list16, hold the intersection
        ' solids for non-planar faces. They stay empty unless such a face is met.
        Dim list9 As New List(Of SolidInfo)
        Dim list10 As New List(Of SolidInfo)
        Dim list11 As New List(Of SolidInfo)
        Dim list12 As New List(Of SolidInfo)
        Dim list13 As New List(Of SolidInfo)
        Dim list14 As New List(Of SolidInfo)

        ' Stays True until the first non-planar face, so the intersection lists for curved faces
        ' are built at most once per call.
        Dim isFirst As Boolean = True
        Dim myLine1 As Line = Nothing
        Dim myLine2 As Line = Nothing
        Dim p1 As XYZ = Nothing
        Dim p2 As XYZ = Nothing
        Dim p3 As XYZ = Nothing
        ' Both reference values are never changed from 0, so every face's axis information gets
        ' zero offsets.
        Dim x_ref As Double = 0
        Dim y_ref As Double = 0
        ' This key string goes into GetRelativeCoordinate and is then stored in the axis
        ' information for each face.
        Dim xyzRef_Renamed As String = KEY_START + BAR_DWFACE0 + KEY_END
        ' One AxisInformation object is reused across faces, and each successful
        ' GetRelativeCoordinate call overwrites its axes, origin and vectors.
        Dim myAxisInformation As New MTJClass.AxisInformation


        ' Planar faces are measured in 2D by overlap priority, and every other face is measured
        ' against intersection solids.
        For Each planarFace As Face In curFaceArr

            If TypeOf planarFace Is PlanarFace Then
                Dim isTopBottom As Boolean = False
                ' The normal is sampled at UV (0.5, 0.5), and the face counts as top or bottom
                ' when its Z part is within PRECISION of +1 or -1. For example, a normal of (0, 0,
                ' -1) gives |-1 + 1| = 0.
                If (Math.Abs(planarFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(planarFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                    isTopBottom = True
                End If
                ' When no local frame can be found the whole face is skipped, including a top or
                ' bottom face, even though the top/bottom conversion below does not use that
                ' frame.
                If CalcGeometry3D.GetRelativeCoordinate(planarFace, myLine1, myLine2, p1, p2, p3, xyzRef_Renamed) = True Then
                    myAxisInformation.axisX = myLine1
                    myAxisInformation.axisY = myLine2
                    myAxisInformation.originPt = p1
                    myAxisInformation.vectorX = p2
                    myAxisInformation.vectorY = p3

                    myAxisInformation.yRef = y_ref
                    myAxisInformation.xRef = x_ref
                    myAxisInformation.xyzRef = xyzRef_Renamed
                    Dim areaGraphy() As GraphicsWithHole = Nothing
                    ' Horizontal faces are converted without the local axis frame, and sloped or
                    ' vertical planar faces are converted with it.
                    If isTopBottom = True Then
                        CalcTransform.TransformFaceToAreaGraphy(planarFace, areaGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(planarFace, myAxisInformation, areaGraphy)
                    End If

                    ' A face that yields no graphics adds no area.
                    If areaGraphy Is Nothing = False Then

                        For Each tempGraphicsWithHole In areaGraphy
                            ' Declared inside the loop, so each graphic starts with an empty
                            ' candidate list and no pieces carry over from the previous graphic.
                            Dim tempList As List(Of BasicOverObjClass1) = Nothing

                            ' The number passed to each call is that group's priority, and the
                            ' Select below uses the same number to choose the field that gets the
                            ' area. Groups 1, 2, 3 and 4 pass both difference and intersection
                            ' lists.
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffZJ, colInterZJ, myAxisInformation, 1, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffMtjSubSlabEdge, colInterMtjSubSlabEdge, myAxisInformation, 2, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffDLJC1, colInterDLJC1, myAxisInformation, 3, tempList)
                            ' DLJC2 shares priority 3 with DLJC1, so its area also ends up in
                            ' interDlctModule. From here on, each call passes only the difference
                            ' list.
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffDLJC2, myAxisInformation, 3, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffZD, colInterZD, myAxisInformation, 4, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffJSJ, myAxisInformation, 5, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffJCL, myAxisInformation, 6, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffTXJC, myAxisInformation, 7, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffKJZ, myAxisInformation, 8, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffQZ, myAxisInformation, 9, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffGirder, myAxisInformation, 10, tempList)
                            ' TQ is given 12 and LL 11, which match Case 12 → interTQModule and
                            ' Case 11 → interLLModule below; the order of the calls does not
                            ' decide the field.
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffTQ, myAxisInformation, 12, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffLL, myAxisInformation, 11, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffXJB, myAxisInformation, 13, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffDC, myAxisInformation, 14, tempList)
                            GetAreaGraphyParam(tempGraphicsWithHole, planarFace, isTopBottom, colDiffZM, myAxisInformation, 15, tempList)

                            ' Overlaps are only resolved when at least one group produced a piece
                            ' on this graphic.
                            If tempList Is Nothing = False AndAlso tempList.Count <> 0 Then
                                ' The face graphic itself goes in with priority 0.
                                ' GetModuleOverObj compares it with the collected pieces and
                                ' returns the pieces, each tagged with a priority.
                                Dim tempBasicOverObjClass As New BasicOverObjClass1
                                tempBasicOverObjClass.priority = 0 '最大的
                                tempBasicOverObjClass.obj = tempGraphicsWithHole
                                Dim tempaBasicOverObjClass1 As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(tempBasicOverObjClass, tempList, tempaBasicOverObjClass1)
                                If tempaBasicOverObjClass1 Is Nothing = False AndAlso tempaBasicOverObjClass1.Count <> 0 Then
                                    For Each tempBasicOverObjClass_Renamed In tempaBasicOverObjClass1
                                        ' Area is divided by 1000 twice, so 4,000,000 becomes 4.
                                        Dim tempArea As Double = tempBasicOverObjClass_Renamed.obj.CalcArea / 1000 / 1000
                                        ' A priority outside 1 to 15 adds no area, but its id is
                                        ' still recorded below.
                                        Select Case tempBasicOverObjClass_Renamed.priority
                                            Case 1
                                                curVolumeCT.interZJModule += tempArea
                                            Case 2
                                                curVolumeCT.interMtjModule += tempArea
                                            Case 3
                                                curVolumeCT.interDlctModule += tempArea
                                            Case 4
                                                curVolumeCT.interZDModule += tempArea
                                            Case 5
                                                curVolumeCT.interJsjModule += tempArea
                                            Case 6
                                                curVolumeCT.interJCLModule += tempArea
                                            Case 7
                                                curVolumeCT.interTXJCModule += tempArea
                                            Case 8
                                                curVolumeCT.interKJZModule += tempArea
                                            Case 9
                                                curVolumeCT.interQZModule += tempArea
                                            Case 10
                                                curVolumeCT.interGirderModule += tempArea
                                            Case 11
                                                curVolumeCT.interLLModule += tempArea
                                            Case 12
                                                curVolumeCT.interTQModule += tempArea
                                            Case 13
                                                curVolumeCT.interXJBModule += tempArea
                                            Case 14
                                                curVolumeCT.interDcModule += tempArea
                                            Case 15
                                                curVolumeCT.interZMModule += tempArea
                                        End Select
                                        ' A VB Collection throws when a key is added twice, so
                                        ' each id is added only if its string key is not already
                                        ' there. Every element that covered any face is recorded
                                        ' once across all faces and calls that share col3DCheckId.
                                        If (col3DCheckId.Contains(tempBasicOverObjClass_Renamed.id.ToString) = False) Then
                                            col3DCheckId.Add(tempBasicOverObjClass_Renamed.id, tempBasicOverObjClass_Renamed.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                '其他面 求交采用体求交计算面积
                If isFirst = True Then
                    '-------构件和立面求交求扣减-------
                    '1 求交
                    list1 = GetInterSolid(dljcInterElem.colInterZj, tempSolid, colErrorRst, False)
                    list2 = GetInterSolid(cocolInterMtjSubSlabEdge, tempSolid, colErrorRst, False)
                    list3 = GetInterSolid(dljcInterElem.colInterDLJC1, tempSolid, colErrorRst, False)
                    list4 = GetInterSolid(dljcInterElem.colInterDLJC2, tempSolid, colErrorRst, False)
                    list5 = GetInterSolid(dljcInterElem.colInterZD, tempSolid, colErrorRst, False)
                    list6 = GetInterSolid(dljcInterElem.colInterJSJ, tempSolid, colErrorRst, False)
                    list7 = GetInterSolid(dljcInterElem.colInterJCL, tempSolid, colErrorRst, False)
                    list8 = GetInterSolid(dljcInterElem.colInterTXJC, tempSolid, colErrorRst, False)
                    list9 = GetInterSolid(dljcInterElem.colInterKJZ, tempSolid, colErrorRst, False)
                    list10 = GetInterSolid(dljcInterElem.colInterQZ, tempSolid, colErrorRst, False)
                    list11 = GetInterSolid(dljcInterElem.colInterGirder, tempSolid, colErrorRst, False)
                    list12 = GetInterSolid(dljcInterElem.colInterLL, tempSolid, colErrorRst, False)
                    list13 = GetInterSolid(dljcInterElem.colInterTQ, tempSolid, colErrorRst, False)
                    list14 = GetInterSolid(dljcInterElem.colInterXJB, tempSolid, colErrorRst, False)
                    list15 = GetInterSolid(dljcInterElem.colInterDC, tempSolid, colErrorRst, False)
                    list16 = GetInterSolid(dljcInterElem.colInterZM, tempSolid, colErrorRst, False)
                    ' These intersections depend only on the solid and the groups, not on the
                    ' face, so they are computed once and reused for every later non-planar face.
                    isFirst = False
                End If

                '获取求交后多个体的面积并求扣减

                curVolumeCT.interZJModule += GetNeedSubArea(planarFace, list1, True)
                ' For each non-planar face, GetNeedSubArea measures the area that the group's
                ' intersection solids take from that face, and the result is added to the same
                ' fields the planar path fills.
                curVolumeCT.interMtjModule += GetNeedSubArea(planarFace, list2, True)
                curVolumeCT.interDlctModule += GetNeedSubArea(planarFace, list3, True)
                ' As on the planar path, DLJC1 and DLJC2 both add to interDlctModule.
                curVolumeCT.interDlctModule += GetNeedSubArea(planarFace, list4, True)
                curVolumeCT.interZDModule += GetNeedSubArea(planarFace, list5, True)
                curVolumeCT.interJsjModule += GetNeedSubArea(planarFace, list6, True)
                curVolumeCT.interJCLModule += GetNeedSubArea(planarFace, list7, True)
                curVolumeCT.interTXJCModule += GetNeedSubArea(planarFace, list8, True)
                curVolumeCT.interKJZModule += GetNeedSubArea(planarFace, list9, True)
                curVolumeCT.interQZModule += GetNeedSubArea(planarFace, list10, True)
                curVolumeCT.interGirderModule += GetNeedSubArea(planarFace, list11, True)
                curVolumeCT.interLLModule += GetNeedSubArea(planarFace, list12, True)
                curVolumeCT.interTQModule += GetNeedSubArea(planarFace, list13, True)
                curVolumeCT.interXJBModule += GetNeedSubArea(planarFace, list14, True)
                curVolumeCT.interDcModule += GetNeedSubArea(planarFace, list15, True)
                curVolumeCT.interZMModule += GetNeedSubArea(planarFace, list16, True)
                '------end求扣减-------
            End If
        Next
        ' Every geometry error from the splits, the intersections and the face work is reported
        ' once, after all faces.
        AddErrorInfo(curEle, colErrorRst, calcItem)
        ' The module fields hold the areas summed over all faces, in the units produced by the
        ' division by 1000 twice.
        Return curVolumeCT
    End Function
#End Region


End Class
