' Measures how much of an independent foundation's surface, and how much of its volume, is taken
' up by the neighbouring elements that intersect it, with one total for each element category.
' Both measuring routines take a JSJInterElem that holds one collection of intersecting elements
' per category, so a category's element set and its bucket in VolumeModuleInfo stay paired. Ids of
' elements involved in a deduction go into the caller's col3DCheckId, and the ids gathered in a
' local col2DCheckId are passed to AddErrorInfo for curEle. GetJSJHoleModuleFace works separately:
' it collects the vertical side faces of the element's hole and builds their area and a formula
' text.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcGeometry2D
Partial Public Class JSJClass
    Inherits BasicClass

    ''' <summary>
    ''' Returns the covered area of each category over the faces in curFaceArr, in metres squared.
    ''' Planar faces are projected into a 2D frame and overlap-resolved against all categories at
    ''' once. Curved faces subtract each category's intersection on its own. Results are added into
    ''' the fields of VolumeModuleInfo, so a face touched by several elements accumulates into
    ''' several buckets.
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea(
                                                        ByVal curSolid As Solid,
                                                        ByVal curFaceArr As FaceArray,
                                                        ByVal jsjInterElem As JSJInterElem,
                                                        ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo
        Dim returnModuleInfo As New VolumeModuleInfo
        ' With no solid or no faces, the caller gets a fresh VolumeModuleInfo with all its totals
        ' left at their defaults.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then Return returnModuleInfo

        Dim curRevitSolid As Solid = curSolid
        ' One collection is shared by every intersection call below and by both face branches,
        ' then handed to AddErrorInfo once at the end.
        Dim col2DCheckId As New Collection

        Dim curColInter As Collection = Nothing
        ' The Mtj and slab-edge elements are merged into one collection, so both feed priority 2
        ' and interMtjModule together.
        AddTwoCollection(jsjInterElem.ColInterMtj, jsjInterElem.ColInterSlabEdge, curColInter)
        Dim interSolidInfoList As New List(Of SolidInfo)
        Dim diffSolidInfoList As New List(Of SolidInfo)
        ' Each category is intersected with the same foundation solid and split into intersecting
        ' and differing SolidInfo lists. The planar-face branch reads these lists; they are built
        ' before the face loop, so the 3D work is done once per call rather than once per face.
        GetInterAndDiffSolid(curRevitSolid, curColInter, interSolidInfoList, diffSolidInfoList, col2DCheckId, False)

        Dim zjInterSolidInfoList As New List(Of SolidInfo)
        Dim zjDiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterZJ, zjInterSolidInfoList, zjDiffSolidInfoList, col2DCheckId, False)

        Dim dljcInterSolidInfoList As New List(Of SolidInfo)
        Dim dljcDiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterDLJC, dljcInterSolidInfoList, dljcDiffSolidInfoList, col2DCheckId, False)

        Dim zdInterSolidInfoList As New List(Of SolidInfo)
        Dim zdDiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterZD, zdInterSolidInfoList, zdDiffSolidInfoList, col2DCheckId, False)

        Dim jsjInterSolidInfoList1 As New List(Of SolidInfo)
        Dim jsjdiffSolidInfoList1 As New List(Of SolidInfo)
        ' The JSJ1 and JSJ2 sets are intersected separately, but both are given priority 5 later,
        ' so their areas land in the single interJsjModule total.
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterJSJ1, jsjInterSolidInfoList1, jsjdiffSolidInfoList1, col2DCheckId, False)

        Dim jsjInterSolidInfoList2 As New List(Of SolidInfo)
        Dim jsjdiffSolidInfoList2 As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterJSJ2, jsjInterSolidInfoList2, jsjdiffSolidInfoList2, col2DCheckId, False)

        Dim jcInterSolidInfoList As New List(Of SolidInfo)
        Dim jcdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterJCL, jcInterSolidInfoList, jcdiffSolidInfoList, col2DCheckId, False)
        Dim jsjtxInterSolidInfoList As New List(Of SolidInfo)
        Dim jsjtxdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterTXJC, jsjtxInterSolidInfoList, jsjtxdiffSolidInfoList, col2DCheckId, False)


        Dim kDZInterSolidInfoList As New List(Of SolidInfo)
        Dim kJZdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterKJZ, kDZInterSolidInfoList, kJZdiffSolidInfoList, col2DCheckId, False)


        Dim qzInterSolidInfoList As New List(Of SolidInfo)
        Dim qzdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterQZ, qzInterSolidInfoList, qzdiffSolidInfoList, col2DCheckId, False)

        Dim girderInterSolidInfoList As New List(Of SolidInfo)
        Dim girderdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterGirder, girderInterSolidInfoList, girderdiffSolidInfoList, col2DCheckId, False)
        Dim llInterSolidInfoList As New List(Of SolidInfo)
        Dim lldiffSolidInfoList As New List(Of SolidInfo)
        '筏板梁
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterLL, llInterSolidInfoList, lldiffSolidInfoList, col2DCheckId, False)
        Dim tQInterSolidInfoList As New List(Of SolidInfo)
        Dim tQdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterTQ, tQInterSolidInfoList, tQdiffSolidInfoList, col2DCheckId, False)
        Dim xjbInterSolidInfoList As New List(Of SolidInfo)
        Dim xjbdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.colInterXJB, xjbInterSolidInfoList, xjbdiffSolidInfoList, col2DCheckId, False)

        Dim dcInterSolidInfoList As New List(Of SolidInfo)
        Dim dcdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterDC, dcInterSolidInfoList, dcdiffSolidInfoList, col2DCheckId, False)
        Dim zmInterSolidInfoList As New List(Of SolidInfo)
        Dim zmdiffSolidInfoList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curRevitSolid, jsjInterElem.ColInterZM, zmInterSolidInfoList, zmdiffSolidInfoList, col2DCheckId, False)

        Dim col2DCheckID1 As New Collection

        Dim zjInterAreaGraphyList As New List(Of SolidInfo)
        Dim mtjInterAreaGraphyList As New List(Of SolidInfo)
        Dim dljcInterAreaGraphyList As New List(Of SolidInfo)
        Dim zdInterAreaGraphyList As New List(Of SolidInfo)
        Dim jsjInterAreaGraphyList1 As New List(Of SolidInfo)
        Dim jsjInterAreaGraphyList2 As New List(Of SolidInfo)
        Dim txjcInterAreaGraphyList As New List(Of SolidInfo)
        Dim jcInterAreaGraphyList As New List(Of SolidInfo)

        Dim kjzInterAreaGraphyList As New List(Of SolidInfo)
        Dim qzInterAreaGraphyList As New List(Of SolidInfo)
        Dim girderInterAreaGraphyList As New List(Of SolidInfo)
        Dim llInterAreaGraphyList As New List(Of SolidInfo)
        Dim tqInterAreaGraphyList As New List(Of SolidInfo)

        Dim xjbInterAreaGraphyList As New List(Of SolidInfo)
        Dim dgInterAreaGraphyList As New List(Of SolidInfo)
        Dim dcInterAreaGraphyList As New List(Of SolidInfo)

        Dim zmInterAreaGraphyList As New List(Of SolidInfo)
        ' Guards the lazy GetInterSolid pass so it runs at most once, on the first non-planar
        ' face, and only if such a face exists.
        Dim needCalc As Boolean = True

        Dim axisX As Line = Nothing
        Dim axisY As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim yRef As Double = 0
        Dim xRef As Double = 0

        ' Passed ByRef to GetRelativeCoordinate, which may rewrite it; the value it returns is
        ' copied into axisInfo.xyzRef for the 2D transform.
        Dim formulaStr As String = "Y1"

        ' A single AxisInformation is overwritten for each planar face, so its fields always
        ' describe the face currently being projected.
        Dim axisInfo As New MTJClass.AxisInformation
        For Each curFace As Face In curFaceArr
            If TypeOf curFace Is PlanarFace Then
                ' A planar face adds nothing to any total unless a local X/Y frame can be built
                ' for it.
                If GetRelativeCoordinate(curFace, axisX, axisY, originPt, vectorX, vectorY, formulaStr) Then
                    axisInfo.axisX = axisX
                    axisInfo.axisY = axisY
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = vectorX
                    axisInfo.vectorY = vectorY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = formulaStr
                    Dim curAreaGraphyList As GraphicsWithHole() = Nothing
                    ' Turns the face into 2D outlines with holes in the face's own frame. A
                    ' Nothing result skips the face.
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, curAreaGraphyList)
                    '1.求出面中的构件面
                    If curAreaGraphyList IsNot Nothing Then
                        For Each curAreaGraphy As GraphicsWithHole In curAreaGraphyList
                            Dim areaGraphyParamList As List(Of BasicOverObjClass1) = Nothing
                            ' The number argument is the category priority, later used to pick the
                            ' total each overlap area goes to. All calls append to the same
                            ' areaGraphyParamList, starting from Nothing, so the list exists only
                            ' if some category touches this outline.
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, zjDiffSolidInfoList, zjInterSolidInfoList, axisInfo, 1, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, diffSolidInfoList, interSolidInfoList, axisInfo, 2, areaGraphyParamList)

                            GetAreaGraphyParam(curAreaGraphy, curFace, False, dljcDiffSolidInfoList, dljcInterSolidInfoList, axisInfo, 3, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, zdDiffSolidInfoList, zdInterSolidInfoList, axisInfo, 4, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, jsjdiffSolidInfoList1, jsjInterSolidInfoList1, axisInfo, 5, areaGraphyParamList)

                            ' From this call on, an overload that takes only the differing list is
                            ' used, unlike the first five categories, which also pass their
                            ' intersecting list.
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, jsjdiffSolidInfoList2, axisInfo, 5, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, jcdiffSolidInfoList, axisInfo, 6, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, jsjtxdiffSolidInfoList, axisInfo, 7, areaGraphyParamList)

                            GetAreaGraphyParam(curAreaGraphy, curFace, False, kJZdiffSolidInfoList, axisInfo, 8, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, qzdiffSolidInfoList, axisInfo, 9, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, girderdiffSolidInfoList, axisInfo, 10, areaGraphyParamList)
                            ' TQ (12) is added before LL (11). The bucket depends on the priority
                            ' number, not on call order, so swapping these lines does not move
                            ' areas between totals.
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, tQdiffSolidInfoList, axisInfo, 12, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, lldiffSolidInfoList, axisInfo, 11, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, xjbdiffSolidInfoList, axisInfo, 13, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, dcdiffSolidInfoList, axisInfo, 14, areaGraphyParamList)
                            GetAreaGraphyParam(curAreaGraphy, curFace, False, zmdiffSolidInfoList, axisInfo, 15, areaGraphyParamList)

                            ' Overlap resolution runs only if at least one category produced
                            ' parameters for this outline.
                            If areaGraphyParamList IsNot Nothing AndAlso areaGraphyParamList.Count <> 0 Then
                                Dim curBaseOverObj As New BasicOverObjClass1
                                ' The foundation outline itself is the base object with priority
                                ' 0. No Case below handles 0, so any leftover part carrying the
                                ' base priority is never counted as covered.
                                curBaseOverObj.priority = 0
                                curBaseOverObj.obj = curAreaGraphy
                                Dim resultOverObjList As List(Of BasicOverObjClass) = Nothing
                                ' Resolves how the category footprints overlap on the base
                                ' outline. Each result piece carries the priority of the category
                                ' it is assigned to and the id of the element behind it.
                                GetModuleOverObj(curBaseOverObj, areaGraphyParamList, resultOverObjList)
                                If resultOverObjList IsNot Nothing AndAlso resultOverObjList.Count <> 0 Then
                                    For Each curOverObj As BasicOverObjClass In resultOverObjList
                                        ' The 2D area is scaled down by a million, for example
                                        ' 2,500,000 becomes 2.5.
                                        Dim tmpArea As Double = curOverObj.obj.CalcArea / 1000 / 1000
                                        ' Maps each priority back to its category total. A
                                        ' priority outside 1 to 15 falls through and is dropped.
                                        Select Case curOverObj.priority
                                            Case 1
                                                returnModuleInfo.interZJModule += tmpArea
                                            Case 2
                                                returnModuleInfo.interMtjModule += tmpArea
                                            Case 3
                                                returnModuleInfo.interDlctModule += tmpArea
                                            Case 4
                                                returnModuleInfo.interZDModule += tmpArea
                                            Case 5
                                                returnModuleInfo.interJsjModule += tmpArea
                                            Case 6
                                                returnModuleInfo.interJCLModule += tmpArea
                                            Case 7
                                                returnModuleInfo.interTXJCModule += tmpArea
                                            Case 8
                                                returnModuleInfo.interKJZModule += tmpArea
                                            Case 9
                                                returnModuleInfo.interQZModule += tmpArea
                                            Case 10
                                                returnModuleInfo.interGirderModule += tmpArea
                                            Case 11
                                                returnModuleInfo.interLLModule += tmpArea
                                            Case 12
                                                returnModuleInfo.interTQModule += tmpArea
                                            Case 13
                                                returnModuleInfo.interXJBModule += tmpArea
                                            Case 14
                                                returnModuleInfo.interDcModule += tmpArea
                                            Case 15
                                                returnModuleInfo.interZMModule += tmpArea
                                        End Select
                                        ' Collection keys are the id text, so the Contains test
                                        ' keeps an element from being added twice. Without it, Add
                                        ' would throw on a duplicate key.
                                        If col3DCheckId.Contains(curOverObj.id.ToString) = False Then col3DCheckId.Add(curOverObj.id, curOverObj.id.ToString)
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' The 3D intersections per category are computed on the first curved face and
                ' reused for every later one.
                If needCalc Then
                    zjInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterZJ, curRevitSolid, col2DCheckId, False)
                    mtjInterAreaGraphyList = GetInterSolid(curColInter, curRevitSolid, col2DCheckId, False)
                    dljcInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterDLJC, curRevitSolid, col2DCheckId, False)
                    zdInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterZD, curRevitSolid, col2DCheckId, False)
                    jsjInterAreaGraphyList1 = GetInterSolid(jsjInterElem.ColInterJSJ1, curRevitSolid, col2DCheckId, False)
                    jsjInterAreaGraphyList2 = GetInterSolid(jsjInterElem.ColInterJSJ2, curRevitSolid, col2DCheckId, False)
                    jcInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterJCL, curRevitSolid, col2DCheckId, False)
                    txjcInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterTXJC, curRevitSolid, col2DCheckId, False)

                    kjzInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterKJZ, curRevitSolid, col2DCheckId, False)
                    qzInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterQZ, curRevitSolid, col2DCheckId, False)
                    girderInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterGirder, curRevitSolid, col2DCheckId, False)
                    llInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterLL, curRevitSolid, col2DCheckId, False)
                    tqInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterTQ, curRevitSolid, col2DCheckId, False)

                    xjbInterAreaGraphyList = GetInterSolid(jsjInterElem.colInterXJB, curRevitSolid, col2DCheckId, False)
                    dcInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterDC, curRevitSolid, col2DCheckId, False)
                    zmInterAreaGraphyList = GetInterSolid(jsjInterElem.ColInterZM, curRevitSolid, col2DCheckId, False)

                    needCalc = False
                End If
                ' Each category's intersection area on this face is subtracted separately. There
                ' is no overlap resolution between categories here, unlike the planar branch.
                returnModuleInfo.interZJModule += GetNeedSubArea(curFace, zjInterAreaGraphyList, True)
                returnModuleInfo.interMtjModule += GetNeedSubArea(curFace, mtjInterAreaGraphyList, True)
                returnModuleInfo.interDlctModule += GetNeedSubArea(curFace, dljcInterAreaGraphyList, True)
                returnModuleInfo.interZDModule += GetNeedSubArea(curFace, zdInterAreaGraphyList, True)
                returnModuleInfo.interJsjModule += GetNeedSubArea(curFace, jsjInterAreaGraphyList1, True)
                ' Both JSJ sets go into the same total, matching the shared priority 5 of the
                ' planar branch.
                returnModuleInfo.interJsjModule += GetNeedSubArea(curFace, jsjInterAreaGraphyList2, True)
                returnModuleInfo.interJCLModule += GetNeedSubArea(curFace, jcInterAreaGraphyList, True)
                returnModuleInfo.interTXJCModule += GetNeedSubArea(curFace, txjcInterAreaGraphyList, True)
                returnModuleInfo.interKJZModule += GetNeedSubArea(curFace, kjzInterAreaGraphyList, True)
                returnModuleInfo.interQZModule += GetNeedSubArea(curFace, qzInterAreaGraphyList, True)

                returnModuleInfo.interGirderModule += GetNeedSubArea(curFace, girderInterAreaGraphyList, True)
                returnModuleInfo.interLLModule += GetNeedSubArea(curFace, llInterAreaGraphyList, True)
                returnModuleInfo.interTQModule += GetNeedSubArea(curFace, tqInterAreaGraphyList, True)
                returnModuleInfo.interXJBModule += GetNeedSubArea(curFace, xjbInterAreaGraphyList, True)
                returnModuleInfo.interDGModule += GetNeedSubArea(curFace, dgInterAreaGraphyList, True)

                returnModuleInfo.interDcModule += GetNeedSubArea(curFace, dcInterAreaGraphyList, True)
                returnModuleInfo.interZMModule += GetNeedSubArea(curFace, zmInterAreaGraphyList, True)
            End If
        Next

        ' Reports the ids collected during the intersection calls for curEle, tagged with
        ' calcItem.
        AddErrorInfo(curEle, col2DCheckId, calcItem)

        ' The planar and curved totals are mixed in the same fields, so every field sums both
        ' kinds of faces.
        Return returnModuleInfo

    End Function

    ''' <summary>
    ''' Returns the volume of the foundation solid taken up by each category, computed in one
    ''' GetIntersectVolume call per category.
    ''' </summary>
    Private Function GetJSJSubVol(ByVal curSolid As Solid,
                                  ByVal jsjInterElem As JSJInterElem,
                                  ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        Dim returnModuleInfo As New VolumeModuleInfo
        ' Only a missing solid short-circuits; empty category collections are left to
        ' GetIntersectVolume.
        If curSolid Is Nothing Then Return returnModuleInfo

        Dim curRevitSolid As Solid = curSolid
        ' Ids from these calls are reported through AddErrorInfo below. Involved element ids also
        ' go into the caller's col3DCheckId.
        Dim col2DCheckId As New Collection
        ' Each volume is divided by 1000 three times, for example 3,000,000,000 becomes 3.
        returnModuleInfo.interZJVol = GetIntersectVolume(jsjInterElem.ColInterZJ, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Only ColInterMtj is used here, whereas the area routine merges it with ColInterSlabEdge.
        returnModuleInfo.interMtjVol = GetIntersectVolume(jsjInterElem.ColInterMtj, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interDlctVol = GetIntersectVolume(jsjInterElem.ColInterDLJC, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interZDVol = GetIntersectVolume(jsjInterElem.ColInterZD, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Volume uses the single ColInterJSJ set, while the area routine uses the JSJ1 and JSJ2
        ' sets.
        returnModuleInfo.interJsjVol = GetIntersectVolume(jsjInterElem.ColInterJSJ, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interJCLVol = GetIntersectVolume(jsjInterElem.ColInterJCL, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interTXJCVol = GetIntersectVolume(jsjInterElem.ColInterTXJC, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interDcVol = GetIntersectVolume(jsjInterElem.ColInterDC, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interZMVol = GetIntersectVolume(jsjInterElem.ColInterZM, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000

        ' Each field is assigned, not added to, so calling this twice on the same VolumeModuleInfo
        ' would not accumulate.
        returnModuleInfo.interKJZVol = GetIntersectVolume(jsjInterElem.colInterKJZ, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interQZVol = GetIntersectVolume(jsjInterElem.colInterQZ, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interGirderVol = GetIntersectVolume(jsjInterElem.colInterGirder, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interLLVol = GetIntersectVolume(jsjInterElem.colInterLL, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interTQVol = GetIntersectVolume(jsjInterElem.colInterTQ, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000
        returnModuleInfo.interXJBVol = GetIntersectVolume(jsjInterElem.colInterXJB, curRevitSolid, col2DCheckId, col3DCheckId, False) / 1000 / 1000 / 1000


        ' Reports the ids collected during the volume intersections for curEle, tagged with
        ' CalcItem.
        AddErrorInfo(curEle, col2DCheckId, CalcItem)
        Return returnModuleInfo
    End Function


    ''' <summary>
    ''' 获取洞口侧面面积
    ''' </summary>
    Private Sub GetJSJHoleModuleFace(ByVal elem As Element, ByVal JSJsolid As Solid, ByRef faceArr As FaceArray, ByRef holeSideArea As Double, ByRef formula As String)
        ' faceArr is passed ByRef to GetJSJHoleSolid as well. Later Append calls add to whatever
        ' the array holds after that call.
        Dim curGeoSolid As Solid = GetJSJHoleSolid(elem, faceArr)
        ' The formula starts with a fixed label. Each face then appends one term starting with
        ' "-", so the text reads as a list of deductions.
        formula = "基础底面不可算范围内洞口侧面积 "
        If curGeoSolid IsNot Nothing Then
            For Each curFace As Face In curGeoSolid.Faces
                ' Keeps only faces whose normal, sampled at parameter (0.5, 0.5), has almost no Z
                ' part, that is, the vertical side walls of the hole.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
                    ' Every vertical face is appended to the caller's faceArr, even if its area is
                    ' not counted below.
                    faceArr.Append(curFace)
                    Dim axisx As Line = Nothing, axisY As Line = Nothing
                    Dim originPt As XYZ = Nothing
                    Dim vectorX As XYZ = Nothing
                    Dim vectorY As XYZ = Nothing
                    Dim formulaStr As String = "Y1"
                    ' If no local frame can be built, the face adds nothing to the area or the
                    ' formula.
                    If GetRelativeCoordinate(curFace, axisx, axisY, originPt, vectorX, vectorY, formulaStr) Then
                        Dim curFaceGraphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(curFace, axisx, axisY, originPt, vectorX, vectorY, formulaStr)
                        ' If the 2D projection fails, the Revit face area in square feet is
                        ' converted to square metres, for example 10.7639 × 0.3048 × 0.3048 ≈ 1.0.
                        If curFaceGraphy Is Nothing Then
                            formula += "-" & CTDbl(curFace.Area * 0.3048 * 0.3048)
                            holeSideArea += curFace.Area * 0.3048 * 0.3048
                        Else
                            Dim perimeter As Double = 0
                            Dim extSide As Double = 0
                            Dim sectionArea As Double = 0
                            ' Fills in the perimeter, the extent along the other side, and the
                            ' section area of the projected face.
                            Call BaseGraphy.CalcArea(curFaceGraphy, perimeter, extSide, sectionArea)
                            ' holeSideArea is added to, not reset, so any value the caller passes
                            ' in is kept and grows.
                            holeSideArea += sectionArea / 1000 / 1000
                            ' With no perimeter, the term is just the area. Otherwise it is
                            ' written as a product, for example perimeter 4000 and extent 500 give
                            ' "-(4×0.5)".
                            If perimeter = 0 Then
                                formula += "-" & CTDbl(sectionArea / 1000 / 1000)
                            Else
                                formula += "-" & "(" & CTDbl(perimeter / 1000) & "×" & CTDbl(extSide / 1000) & ")"
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

End Class
