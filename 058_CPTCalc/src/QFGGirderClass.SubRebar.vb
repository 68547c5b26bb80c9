' Computes how much formwork area, volume and length must be deducted where the current element
' meets other elements, grouped by category (pole, girder, TWall, board, QWall, QFG, CT, YD, MCD).
' Each of the three functions reads the per-category collections held in a YDInterElem and adds
' per-category totals into a fresh info object. It also records the ids of the elements involved
' in the caller's col3DCheckId, keyed by id string. The area and volume functions gather geometry
' failures in a local collection and report them once at the end through AddErrorInfo, against the
' class member curEle.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports CommonLib.CComFunc

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "计算扣减模板面积"

    ''' <summary>
    ''' 计算与各类构件相交需扣减的模板面积
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetYDIntersectModule(ByVal curSolid As Solid, ByVal colFace As Collection, ByVal isAddTopFace As Boolean, ByVal topFaces As Collection, ByVal isAddDTFace As Boolean, ByVal DTFaces As Collection, ByVal interElem As YDInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As YDModuleInfo
        Dim moduleInfo As New YDModuleInfo

        ' With no solid or no intersection data, every total in the returned object keeps its
        ' default value and no errors are reported.
        If curSolid Is Nothing OrElse interElem Is Nothing Then Return moduleInfo

        Dim calcSolid As Solid = curSolid
        ' Every intersection call below writes its failures into this one collection, so they are
        ' reported together after all faces are processed.
        Dim colError As New Collection

        Dim poleInter As New List(Of SolidInfo)
        Dim poleDiff As New List(Of SolidInfo)
        Dim poleSolids As New List(Of SolidInfo)
        ' For each category, the current solid is split into the parts that intersect the listed
        ' elements and the parts that differ from them. The matching *Solids lists stay empty
        ' unless a non-planar face is met.
        GetInterAndDiffSolid(calcSolid, interElem.colInterPole, poleInter, poleDiff, colError, False)

        Dim girderInter As New List(Of SolidInfo)
        Dim girderDiff As New List(Of SolidInfo)
        Dim girderSolids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterGirder, girderInter, girderDiff, colError, False)

        Dim tWallInter As New List(Of SolidInfo)
        Dim tWallDiff As New List(Of SolidInfo)
        Dim tWallSolids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterTWall, tWallInter, tWallDiff, colError, False)

        Dim boardInter As New List(Of SolidInfo)
        Dim boardDiff As New List(Of SolidInfo)
        Dim boardSolids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterBoard, boardInter, boardDiff, colError, False)

        Dim qWallInter As New List(Of SolidInfo)
        Dim qWallDiff As New List(Of SolidInfo)
        Dim qWallSolids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterQWall, qWallInter, qWallDiff, colError, False)

        Dim qfg1Inter As New List(Of SolidInfo)
        Dim qfg1Diff As New List(Of SolidInfo)
        Dim qfg1Solids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterQFG1, qfg1Inter, qfg1Diff, colError, False)

        Dim qfg2Inter As New List(Of SolidInfo)
        Dim qfg2Diff As New List(Of SolidInfo)
        Dim qfg2Solids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterQFG2, qfg2Inter, qfg2Diff, colError, False)

        Dim ctInter As New List(Of SolidInfo)
        Dim ctDiff As New List(Of SolidInfo)
        Dim ctSolids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterCT, ctInter, ctDiff, colError, False)

        Dim yd1Inter As New List(Of SolidInfo)
        Dim yd1Diff As New List(Of SolidInfo)
        Dim yd1Solids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterYD1, yd1Inter, yd1Diff, colError, False)

        Dim yd2Inter As New List(Of SolidInfo)
        Dim yd2Diff As New List(Of SolidInfo)
        Dim yd2Solids As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, interElem.colInterYD2, yd2Inter, yd2Diff, colError, False)

        Dim mcdInter As New List(Of SolidInfo)
        Dim mcdDiff As New List(Of SolidInfo)
        Dim mcdSolids As New List(Of SolidInfo)
        ' MCD elements go through their own variant of the split. Its results feed the same
        ' overlap step as the other categories.
        GetInterAndDiffSolidMCD(calcSolid, interElem.colInterMCD, mcdInter, mcdDiff, colError, False)

        Dim axisX As Line = Nothing
        Dim axisY As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = ""
        ' One AxisInformation is reused for every planar face and overwritten each time a local
        ' frame is built.
        Dim axisInfo As New MTJClass.AxisInformation
        ' Marks that the per-category intersection solids for curved faces have not been computed
        ' yet.
        Dim isFirstCurved As Boolean = True

        If colFace IsNot Nothing AndAlso colFace.Count > 0 Then
            For Each curFace As Face In colFace
                ' When top faces are not to be counted, any face equal to one in topFaces is
                ' skipped entirely and adds nothing to any total.
                If Not isAddTopFace Then
                    Dim isTopFace As Boolean = False
                    If topFaces IsNot Nothing AndAlso topFaces.Count <> 0 Then
                        For Each topFace As Face In topFaces
                            If topFace = curFace Then
                                isTopFace = True
                                Exit For
                            End If
                        Next
                    End If
                    If isTopFace Then Continue For
                End If

                ' The same exclusion applies to faces found in DTFaces when isAddDTFace is False.
                If Not isAddDTFace Then
                    Dim isDTFace As Boolean = False
                    If DTFaces IsNot Nothing AndAlso DTFaces.Count <> 0 Then
                        For Each dtFace As Face In DTFaces
                            If dtFace = curFace Then
                                isDTFace = True
                                Exit For
                            End If
                        Next
                    End If
                    If isDTFace Then Continue For
                End If

                If TypeOf curFace Is PlanarFace Then
                    Dim isHorizontal As Boolean = False
                    ' The normal is sampled at parameter (0.5, 0.5). For example, a normal of
                    ' (0,0,-1) gives |Z+1| = 0, which is below PRECISION, so the face counts as
                    ' horizontal. A side face with normal (1,0,0) fails both tests.
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isHorizontal = True
                    End If

                    ' Only faces for which a local frame can be built are measured. Otherwise the
                    ' planar face adds nothing, because there is no else branch. xRef and yRef are
                    ' copied in as zero.
                    If CalcGeometry3D.GetRelativeCoordinate(curFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then
                        axisInfo.axisX = axisX
                        axisInfo.axisY = axisY
                        axisInfo.originPt = originPt
                        axisInfo.vectorX = vectorX
                        axisInfo.vectorY = vectorY
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        Dim areaGraphys() As GraphicsWithHole = Nothing
                        ' Horizontal faces are converted without the local frame. Every other
                        ' planar face is mapped into the frame taken from GetRelativeCoordinate.
                        If isHorizontal Then
                            CalcTransform.TransformFaceToAreaGraphy(curFace, areaGraphys)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, areaGraphys)
                        End If

                        If areaGraphys IsNot Nothing Then
                            For Each areaGraphy As GraphicsWithHole In areaGraphys
                                ' The calls below collect overlap pieces for this face region into
                                ' listOverObj, each tagged with the number passed. QFG1 and QFG2
                                ' share 6, and YD1 and YD2 share 8. QWall, QFG2 and YD2 use the
                                ' overload that takes no intersection list.
                                Dim listOverObj As List(Of BasicOverObjClass1) = Nothing
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, poleDiff, poleInter, axisInfo, 1, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, girderDiff, girderInter, axisInfo, 2, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, tWallDiff, tWallInter, axisInfo, 3, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, boardDiff, boardInter, axisInfo, 4, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, qWallDiff, axisInfo, 5, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, qfg1Diff, qfg1Inter, axisInfo, 6, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, qfg2Diff, axisInfo, 6, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, ctDiff, ctInter, axisInfo, 7, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, yd1Diff, yd1Inter, axisInfo, 8, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, yd2Diff, axisInfo, 8, listOverObj)
                                GetAreaGraphyParam(areaGraphy, curFace, isHorizontal, mcdDiff, mcdInter, axisInfo, 9, listOverObj)

                                If listOverObj IsNot Nothing AndAlso listOverObj.Count <> 0 Then
                                    ' The face region itself becomes the base object with priority
                                    ' 0, and GetModuleOverObj resolves the collected overlaps
                                    ' against it.
                                    Dim baseObj As New BasicOverObjClass1
                                    baseObj.priority = 0
                                    baseObj.obj = areaGraphy

                                    Dim listResult As List(Of BasicOverObjClass) = Nothing
                                    GetModuleOverObj(baseObj, listOverObj, listResult)

                                    If listResult IsNot Nothing AndAlso listResult.Count <> 0 Then
                                        For Each overObj As BasicOverObjClass In listResult
                                            ' CalcArea is divided by 1000 twice. For example,
                                            ' 3,000,000 becomes 3.0.
                                            Dim area As Double = overObj.obj.CalcArea() / 1000 / 1000
                                            ' The priority tag sends each piece to its category
                                            ' total. A piece tagged 0 matches no case and is not
                                            ' counted.
                                            Select Case overObj.priority
                                                Case 1
                                                    moduleInfo.interPoleModule += area
                                                Case 2
                                                    moduleInfo.interGirderModule += area
                                                Case 3
                                                    moduleInfo.interTWallModule += area
                                                Case 4
                                                    moduleInfo.interBoardModule += area
                                                Case 5
                                                    moduleInfo.interQWallModule += area
                                                Case 6
                                                    moduleInfo.interQFGModule += area
                                                Case 7
                                                    moduleInfo.interCTModule += area
                                                Case 8
                                                    moduleInfo.interYDModule += area
                                                Case 9
                                                    moduleInfo.interMCDModule += area
                                            End Select

                                            ' Collection.Add throws when the key already exists,
                                            ' so the id string is checked first. This also keeps
                                            ' each element listed once, however many faces touch
                                            ' it.
                                            If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                                                col3DCheckId.Add(overObj.id, overObj.id.ToString())
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Intersection solids for all categories are computed on the first non-planar
                    ' face only and reused for every later one, since they depend on the solid and
                    ' not on the face.
                    If isFirstCurved Then
                        poleSolids = GetInterSolid(interElem.colInterPole, calcSolid, colError, False)
                        girderSolids = GetInterSolid(interElem.colInterGirder, calcSolid, colError, False)
                        tWallSolids = GetInterSolid(interElem.colInterTWall, calcSolid, colError, False)
                        boardSolids = GetInterSolid(interElem.colInterBoard, calcSolid, colError, False)
                        qWallSolids = GetInterSolid(interElem.colInterQWall, calcSolid, colError, False)
                        qfg1Solids = GetInterSolid(interElem.colInterQFG1, calcSolid, colError, False)
                        qfg2Solids = GetInterSolid(interElem.colInterQFG2, calcSolid, colError, False)
                        ctSolids = GetInterSolid(interElem.colInterCT, calcSolid, colError, False)
                        yd1Solids = GetInterSolid(interElem.colInterYD1, calcSolid, colError, False)
                        yd2Solids = GetInterSolid(interElem.colInterYD2, calcSolid, colError, False)
                        mcdSolids = GetInterSolid(interElem.colInterMCD, calcSolid, colError, False)
                        isFirstCurved = False
                    End If

                    ' On curved faces, GetNeedSubArea measures the area directly against the
                    ' intersection solids. This path neither adds ids to col3DCheckId nor applies
                    ' the unit division used for planar faces.
                    moduleInfo.interPoleModule += GetNeedSubArea(curFace, poleSolids, True)
                    moduleInfo.interGirderModule += GetNeedSubArea(curFace, girderSolids, True)
                    moduleInfo.interTWallModule += GetNeedSubArea(curFace, tWallSolids, True)
                    moduleInfo.interBoardModule += GetNeedSubArea(curFace, boardSolids, True)
                    moduleInfo.interQWallModule += GetNeedSubArea(curFace, qWallSolids, True)
                    moduleInfo.interQFGModule += GetNeedSubArea(curFace, qfg1Solids, True)
                    moduleInfo.interQFGModule += GetNeedSubArea(curFace, qfg2Solids, True)
                    moduleInfo.interCTModule += GetNeedSubArea(curFace, ctSolids, True)
                    moduleInfo.interYDModule += GetNeedSubArea(curFace, yd1Solids, True)
                    ' YD1 and YD2 both go into interYDModule, matching the planar path. QFG1 and
                    ' QFG2 likewise both go into interQFGModule.
                    moduleInfo.interYDModule += GetNeedSubArea(curFace, yd2Solids, True)
                    moduleInfo.interMCDModule += GetNeedSubArea(curFace, mcdSolids, True)
                End If
            Next
        End If

        ' All errors gathered across the categories and faces are attached to curEle under
        ' calcItem in one call.
        AddErrorInfo(curEle, colError, calcItem)

        Return moduleInfo
    End Function

#End Region

#Region "计算扣减体积"

    ''' <summary>
    ''' 计算与各类构件相交需扣减的体积
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetYDSubVol(ByVal curSolid As Solid, ByVal interElem As YDInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As YDVolInfo
        Dim volInfo As New YDVolInfo

        ' Only the intersection data is checked here. curSolid is passed on to each volume call
        ' unchanged.
        If interElem Is Nothing Then Return volInfo

        Dim colError As New Collection
        Dim calcSolid As Solid = curSolid

        ' Each call returns the intersected volume for one category and may add element ids to
        ' col3DCheckId. All calls share colError.
        volInfo.interPoleVol = GetIntersectVolume(interElem.colInterPole, calcSolid, colError, col3DCheckId, False)
        volInfo.interGirderVol = GetIntersectVolume(interElem.colInterGirder, calcSolid, colError, col3DCheckId, False)
        ' The TWall collection fills interWallVol. The QFG and YD totals are taken from the QFG1
        ' and YD1 collections.
        volInfo.interWallVol = GetIntersectVolume(interElem.colInterTWall, calcSolid, colError, col3DCheckId, False)
        volInfo.interBoardVol = GetIntersectVolume(interElem.colInterBoard, calcSolid, colError, col3DCheckId, False)
        volInfo.interQFGVol = GetIntersectVolume(interElem.colInterQFG1, calcSolid, colError, col3DCheckId, False)
        volInfo.interCTVol = GetIntersectVolume(interElem.colInterCT, calcSolid, colError, col3DCheckId, False)
        volInfo.interYDVol = GetIntersectVolume(interElem.colInterYD1, calcSolid, colError, col3DCheckId, False)
        ' MCD uses its own volume routine, which takes no trailing flag.
        volInfo.interMCDVol = GetIntersectVolumeMCD(interElem.colInterMCD, calcSolid, colError, col3DCheckId)

        AddErrorInfo(curEle, colError, calcItem)

        Return volInfo
    End Function

#End Region

#Region "计算扣减长度"

    ''' <summary>
    ''' 计算与各类构件相交需扣减的长度
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetYDSubLen(ByVal elem As Element, ByVal listCurve As List(Of Curve), ByVal yxInterElem As YDInterElem, ByRef col3DCheckId As Collection, Optional ByVal isDedMYC As Boolean = True) As YDLenInfo
        Dim lenInfo As New YDLenInfo

        ' An empty or missing curve list returns all-zero lengths. yxInterElem is read only after
        ' this check.
        If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return lenInfo

        For Each curCurve As Curve In listCurve
            ' A new overlap list per curve keeps segments found on different curves from being
            ' combined in the ordering step.
            Dim listOverLine As New List(Of LineOverLineInfo3D)
            ' Poles use their own line routine, which is the only one to receive isDedMYC.
            GetLineParamPole(curCurve, 1, yxInterElem.colInterPole, listOverLine, isDedMYC)
            GetLineParam(curCurve, 2, yxInterElem.colInterGirder, listOverLine)
            GetLineParam(curCurve, 3, yxInterElem.colInterTWall, listOverLine)
            GetLineParam(curCurve, 4, yxInterElem.colInterBoard, listOverLine)
            ' The priority numbers here run from 1 to 8 and differ from the area path; for
            ' example, CT is 6 here but 7 there. They only need to agree with the Select Case
            ' below.
            GetLineParam(curCurve, 5, yxInterElem.colInterQFG1, listOverLine)
            GetLineParam(curCurve, 6, yxInterElem.colInterCT, listOverLine)
            GetLineParam(curCurve, 7, yxInterElem.colInterYD1, listOverLine)
            GetLineParamMCD(curCurve, 8, yxInterElem.colInterMCD, listOverLine)

            Dim listOrder As List(Of LineOverLineInfo3D) = Nothing
            ' The collected overlaps are turned into listOrder along curCurve, and only its
            ' segments are summed below.
            GetOrderObjParamWithoutRepeat(curCurve, listOverLine, listOrder)

            If listOrder IsNot Nothing AndAlso listOrder.Count > 0 Then
                For Each overLine As LineOverLineInfo3D In listOrder
                    Select Case overLine.priority
                        Case 1
                            ' Curve.Length is in Revit internal feet, and 0.3048 converts it to
                            ' metres. For example, a 10 ft overlap adds 3.048.
                            lenInfo.interPoleLen += overLine.curve.Length * 0.3048
                        Case 2
                            lenInfo.interGirderLen += overLine.curve.Length * 0.3048
                        Case 3
                            lenInfo.interWallLen += overLine.curve.Length * 0.3048
                        Case 4
                            lenInfo.interBoardLen += overLine.curve.Length * 0.3048
                        Case 5
                            lenInfo.interQFGLen += overLine.curve.Length * 0.3048
                        Case 6
                            lenInfo.interCTLen += overLine.curve.Length * 0.3048
                        Case 7
                            lenInfo.interYDLen += overLine.curve.Length * 0.3048
                        Case 8
                            lenInfo.interMCDLen += overLine.curve.Length * 0.3048
                    End Select

                    ' The key is the element's integer id as a string. The check avoids a
                    ' duplicate-key exception when the same element overlaps several curves.
                    If Not col3DCheckId.Contains(overLine.elem.Id.IntegerValue.ToString()) Then
                        col3DCheckId.Add(overLine.elem.Id.IntegerValue, overLine.elem.Id.IntegerValue.ToString())
                    End If
                Next
            End If
        Next

        ' The returned totals are summed over every curve in listCurve.
        Return lenInfo
    End Function

#End Region

End Class
