' Computes, for one solid, how much of its surface is covered by each category of neighbouring
' element and returns those per-category totals in a VolumeModuleInfo. The first stage splits the
' solid against every category's element collection, producing intersecting and non-intersecting
' solid lists. The second stage walks the solid's faces. Planar faces are flattened into graphics,
' each category's overlaps are tagged with a priority, those overlaps are merged, and the results
' are summed by priority. Non-planar faces instead add per-category areas from solids that are
' computed once, on the first such face.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcTransform
Imports CPTCalc.GeomCommon3D
Imports CPTCalc.GlobalConsClass
Imports CptLib
Imports CPTCalc.MTJClass
Imports CPTCalc.GlobalClass
Imports CPTCalc.GlobalMethod
Imports CPTCalc.CheckRelation
Imports Autodesk.Revit.DB.Structure
Imports CPTCalc.ComCheckIdLib
Imports Autodesk.Revit.Attributes
Imports CPTCalc.ComModuleLib
Imports CPTCalc.ComSolidLib
Partial Public Class BasicClass
    Inherits BaseGraphy

#Region "求与体量模块（3D常规模型体量+风道模型）相交的扣减的体积"
    ''' <summary>
    ''' Every category is measured against the same curSolid, and the totals build up over all faces
    ''' in curModuleFaceArr. Element ids found on planar faces are appended to the caller's
    ''' col3DCheckId, which must already exist because the code calls Contains and Add on it without
    ''' a null check.
    ''' </summary>
    Protected Function GetDCIntersectModule(ByVal curSolid As Solid, ByVal curModuleFaceArr As FaceArray, ByVal foundationInterElem As FoundationInterElem, ByRef col3DCheckId As Collection, calcItem As String) As VolumeModuleInfo
        ' Every total starts at its default value. An early return therefore reports zero area for
        ' every category.
        Dim moduleVolumeInfo As New VolumeModuleInfo
        ' This exit comes before AddErrorInfo, so nothing is recorded for a missing solid or
        ' element. A missing face array does not exit here: the splits still run, the face loop is
        ' skipped, and AddErrorInfo is still called.
        If curSolid Is Nothing OrElse foundationInterElem Is Nothing Then Return moduleVolumeInfo
        '第一步，求相交实体与需扣减相交实体的相交体与非相交体
        Dim curSolidZJ As Solid = curSolid
        ' Declared but not read or written anywhere below.
        Dim curZJCheckIdCol As New Collection
        ' One collection shared by every GetInterAndDiffSolid and GetInterSolid call. Whatever
        ' those calls put in it, for all categories together, is handed to AddErrorInfo at the
        ' end.
        Dim curDKColid As New Collection
        Dim interZJSolidList As New List(Of SolidInfo)
        Dim diffZJSolidList As New List(Of SolidInfo)
        ' Stays empty unless a non-planar face is met, because only that branch assigns the
        ' per-category CheckIdCol lists.
        Dim interZJModuleCheckIdCol As New List(Of SolidInfo)
        ' Each category gets its own pair of output lists: solids intersecting curSolidZJ and the
        ' non-intersecting remainder. Both lists are later given to GetAreaGraphyParam for that
        ' category.
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterZJ, interZJSolidList, diffZJSolidList, curDKColid, False)
        Dim interDBHJDSolidList As New List(Of SolidInfo)
        Dim diffDBHJDSolidList As New List(Of SolidInfo)
        Dim interDBHJDModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterDBHJD, interDBHJDSolidList, diffDBHJDSolidList, curDKColid, False)
        Dim interMTJSolidList As New List(Of SolidInfo)
        Dim diffMTJSolidList As New List(Of SolidInfo)
        Dim interMTJModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterMtj, interMTJSolidList, diffMTJSolidList, curDKColid, False)
        ' Slab-edge gets no CheckIdCol list, so it is left out of the non-planar face branch
        ' entirely.
        Dim interSlabEdgeSolidList As New List(Of SolidInfo)
        Dim diffSlabEdgeSolidList As New List(Of SolidInfo)
        ' Only interSlabEdgeSolidList is used later. diffSlabEdgeSolidList is filled here and not
        ' read afterwards.
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterSlabEdge, interSlabEdgeSolidList, diffSlabEdgeSolidList, curDKColid, False)
        Dim interDLSolidList As New List(Of SolidInfo)
        Dim diffDLSolidList As New List(Of SolidInfo)
        Dim interDLModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterDLJC, interDLSolidList, diffDLSolidList, curDKColid, False)
        Dim interZDSolidList As New List(Of SolidInfo)
        Dim diffZDSolidList As New List(Of SolidInfo)
        Dim interZDModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterZD, interZDSolidList, diffZDSolidList, curDKColid, False)
        Dim interPoleSolidList As New List(Of SolidInfo)
        Dim diffPoleSolidList As New List(Of SolidInfo)
        Dim interPoleModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterPole, interPoleSolidList, diffPoleSolidList, curDKColid, False)
        Dim interJsjSolidList As New List(Of SolidInfo)
        Dim diffJsjSolidList As New List(Of SolidInfo)
        Dim interJsjModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterJSJ, interJsjSolidList, diffJsjSolidList, curDKColid, False)
        Dim interJCLSolidList As New List(Of SolidInfo)
        Dim diffJCLSolidList As New List(Of SolidInfo)
        Dim interJCLModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterJCL, interJCLSolidList, diffJCLSolidList, curDKColid, False)
        Dim interTXJCSolidList As New List(Of SolidInfo)
        Dim diffTXJCSolidList As New List(Of SolidInfo)
        Dim interTXJCModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterTXJC, interTXJCSolidList, diffTXJCSolidList, curDKColid, False)
        Dim interKJZSolidList As New List(Of SolidInfo)
        Dim diffKJZSolidList As New List(Of SolidInfo)
        Dim interKJZModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterKJZ, interKJZSolidList, diffKJZSolidList, curDKColid, False)
        Dim interQZSolidList As New List(Of SolidInfo)
        Dim diffQZSolidList As New List(Of SolidInfo)
        Dim interQZModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterQZ, interQZSolidList, diffQZSolidList, curDKColid, False)
        Dim interGirderSolidList As New List(Of SolidInfo)
        Dim diffGirderSolidList As New List(Of SolidInfo)
        Dim interGirderModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterGirder, interGirderSolidList, diffGirderSolidList, curDKColid, False)
        Dim interLLSolidList As New List(Of SolidInfo)
        Dim diffLLSolidList As New List(Of SolidInfo)
        Dim interLLModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterLL, interLLSolidList, diffLLSolidList, curDKColid, False)
        Dim interTQSolidList As New List(Of SolidInfo)
        Dim diffTQSolidList As New List(Of SolidInfo)
        Dim interTQModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterTQ, interTQSolidList, diffTQSolidList, curDKColid, False)
        Dim interXJBSolidList As New List(Of SolidInfo)
        Dim diffXJBSolidList As New List(Of SolidInfo)
        Dim interXJBModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterXJB, interXJBSolidList, diffXJBSolidList, curDKColid, False)
        Dim interDGSolidList As New List(Of SolidInfo)
        Dim diffDGSolidList As New List(Of SolidInfo)
        Dim interDGModuleCheckIdCol As New List(Of SolidInfo)
        ' This category goes through a separate routine, GetDGInterAndDiffSolid, which takes no
        ' trailing Boolean. Its outputs are still used at priority 16 like the other pairs.
        GetDGInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterDG, interDGSolidList, diffDGSolidList, curDKColid)
        Dim interDC1SolidList As New List(Of SolidInfo)
        Dim diffDC1SolidList As New List(Of SolidInfo)
        Dim interDCModuleCheckIdCol As New List(Of SolidInfo)
        ' DC1 and DC2 are split separately here, but both end up in the single interDcModule total
        ' in both face branches.
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterDC1, interDC1SolidList, diffDC1SolidList, curDKColid, False)
        Dim interDC2SolidList As New List(Of SolidInfo)
        Dim diffDC2SolidList As New List(Of SolidInfo)
        Dim interDC2ModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterDC2, interDC2SolidList, diffDC2SolidList, curDKColid, False)
        Dim interZMSolidList As New List(Of SolidInfo)
        Dim diffZMSolidList As New List(Of SolidInfo)
        Dim interZMModuleCheckIdCol As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidZJ, foundationInterElem.colInterZM1, interZMSolidList, diffZMSolidList, curDKColid, False)
        '第二步，按面挖砌
        Dim modulePosition1, modulePosition2 As Line
        Dim modulePosition3, modulevector1, modulevector2 As XYZ
        Dim moduleW, moduleH As Double
        modulePosition1 = Nothing
        modulePosition2 = Nothing
        modulePosition3 = Nothing
        modulevector1 = Nothing
        modulevector2 = Nothing
        ' moduleW and moduleH are never changed after this. So xRef and yRef on moduleAxisInfo are
        ' always written as 0.
        moduleW = 0
        moduleH = 0
        Dim curModuleRefXYZ As String = ""
        ' A single AxisInformation instance is reused for every planar face. All of its fields are
        ' overwritten before each use, so no values carry over from one face to the next.
        Dim moduleAxisInfo As New AxisInformation
        ' Makes the per-category GetInterSolid calls run only on the first non-planar face. Later
        ' non-planar faces reuse those results.
        Dim bfirst As Boolean = True
        If curModuleFaceArr IsNot Nothing AndAlso curModuleFaceArr.Size > 0 Then
            For Each curface As Face In curModuleFaceArr
                ' Planar faces take the graphics-overlap path. Every other face type falls to the
                ' Else branch further down, which works with whole intersecting solids.
                If TypeOf curface Is PlanarFace Then  '求模块的面积，如果有面坐标和面坐标一样的，相当于求交集，要去掉
                    '遍历相交的实体求面积
                    Dim bSameParamFace As Boolean = False
                    ' A planar face has one normal, so sampling it at UV(0.5, 0.5) gives that
                    ' normal. A normal of (0, 0, -1) gives |Z + 1| = 0 < PRECISION, so a face
                    ' pointing straight up or down is flagged.
                    If Math.Abs(curface.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curface.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then bSameParamFace = True
                    ' When no local coordinate frame can be built for the face, the face is
                    ' skipped and contributes nothing to any total.
                    If CalcGeometry3D.GetRelativeCoordinate(curface, modulePosition1, modulePosition2, modulePosition3, modulevector1, modulevector2, curModuleRefXYZ) Then
                        moduleAxisInfo.axisX = modulePosition1
                        moduleAxisInfo.axisY = modulePosition2
                        moduleAxisInfo.originPt = modulePosition3
                        moduleAxisInfo.vectorX = modulevector1
                        moduleAxisInfo.vectorY = modulevector2
                        ' With moduleH and moduleW fixed at 0, the reference offsets stay at 0 for
                        ' every face.
                        moduleAxisInfo.yRef = moduleH
                        moduleAxisInfo.xRef = moduleW
                        moduleAxisInfo.xyzRef = curModuleRefXYZ
                        Dim tranFaceToBashGraphics() As GraphicsWithHole = Nothing
                        ' Up- or down-facing faces are flattened without the module axes. Every
                        ' other planar face is projected using the axes just derived from it.
                        If bSameParamFace Then
                            TransformFaceToAreaGraphy(curface, tranFaceToBashGraphics)
                        Else
                            TransformFaceToAreaGraphy(curface, moduleAxisInfo, tranFaceToBashGraphics) '以模块的坐标轴方向求面积
                        End If
                        ' A face that produced no graphics adds nothing. One face can yield
                        ' several graphics, and each is processed separately.
                        If tranFaceToBashGraphics IsNot Nothing Then
                            For Each gra3D As GraphicsWithHole In tranFaceToBashGraphics
                                '带扣减的面求体积 
                                Dim calModuleOverObjCol As List(Of BasicOverObjClass1) = Nothing
                                '求与各种实体相交的面
                                '求得面所在的模块相交的面
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffZJSolidList, interZJSolidList, moduleAxisInfo, 1, calModuleOverObjCol)
                                ' Each call checks the graphic against one category's solids and
                                ' appends overlaps tagged with that category's priority to
                                ' calModuleOverObjCol. That list starts as Nothing for each
                                ' graphic. The Select below maps priority 2 to interHJDModule.
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffDBHJDSolidList, interDBHJDSolidList, moduleAxisInfo, 2, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffMTJSolidList, interMTJSolidList, moduleAxisInfo, 3, calModuleOverObjCol)
                                ' This call uses the overload without a diff list and reuses
                                ' priority 3. Slab-edge overlaps are therefore added to
                                ' interMtjModule together with MTJ.
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, interSlabEdgeSolidList, moduleAxisInfo, 3, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffDLSolidList, interDLSolidList, moduleAxisInfo, 4, calModuleOverObjCol)

                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffZDSolidList, interZDSolidList, moduleAxisInfo, 5, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffPoleSolidList, interPoleSolidList, moduleAxisInfo, 6, calModuleOverObjCol)

                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffJsjSolidList, interJsjSolidList, moduleAxisInfo, 7, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffJCLSolidList, interJCLSolidList, moduleAxisInfo, 8, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffTXJCSolidList, interTXJCSolidList, moduleAxisInfo, 9, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffKJZSolidList, interKJZSolidList, moduleAxisInfo, 10, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffQZSolidList, interQZSolidList, moduleAxisInfo, 11, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffGirderSolidList, interGirderSolidList, moduleAxisInfo, 12, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffLLSolidList, interLLSolidList, moduleAxisInfo, 13, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffTQSolidList, interTQSolidList, moduleAxisInfo, 14, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffXJBSolidList, interXJBSolidList, moduleAxisInfo, 15, calModuleOverObjCol)
                                ' Priority 16 pairs with the GetDGInterAndDiffSolid outputs and is
                                ' summed into interDGModule.
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffDGSolidList, interDGSolidList, moduleAxisInfo, 16, calModuleOverObjCol)
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffDC1SolidList, interDC1SolidList, moduleAxisInfo, 17, calModuleOverObjCol)
                                ' DC2 passes both of its lists and reuses priority 17, so
                                ' its merged area goes into interDcModule alongside DC1.
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffDC2SolidList, interDC2SolidList, moduleAxisInfo, 17, calModuleOverObjCol)
                                ' Priority 18 is the highest tag in use. Any priority with no
                                ' matching Case in the Select below would be dropped from every
                                ' total, but its id would still be recorded.
                                GetAreaGraphyParam(gra3D, curface, bSameParamFace, diffZMSolidList, interZMSolidList, moduleAxisInfo, 18, calModuleOverObjCol)
                                '获取有效的重叠实体信息 
                                If calModuleOverObjCol Is Nothing OrElse calModuleOverObjCol.Count = 0 Then Continue For
                                ' The face graphic itself goes into the merge as the base object.
                                Dim curModuleOverObjEx As New BasicOverObjClass1
                                ' Priority 0 marks this base object. No Case matches 0, so if 0
                                ' appears in the merged results it is not added to any total.
                                curModuleOverObjEx.priority = 0
                                curModuleOverObjEx.obj = gra3D
                                Dim curModuleCalcOverObjMerge As List(Of BasicOverObjClass) = Nothing
                                ' Merges the base graphic with every tagged overlap into
                                ' curModuleCalcOverObjMerge. The totals below are read only from
                                ' this merged list, not from the raw overlaps.
                                GetModuleOverObj(curModuleOverObjEx, calModuleOverObjCol, curModuleCalcOverObjMerge)
                                ' An empty merge result skips to the next graphic, the same as
                                ' when there are no overlaps at all.
                                If curModuleCalcOverObjMerge Is Nothing OrElse curModuleCalcOverObjMerge.Count = 0 Then Continue For
                                For Each curInfo As BasicOverObjClass In curModuleCalcOverObjMerge
                                    ' Divides by 1000 twice, so a CalcArea of 2,500,000 becomes
                                    ' 2.5. Areas from the planar path are scaled this way. The
                                    ' non-planar branch adds GetNeedSubArea results without this
                                    ' division.
                                    Dim areaMeter As Double = curInfo.obj.CalcArea / 1000 / 1000
                                    ' The priority tag given at the GetAreaGraphyParam call
                                    ' decides which total the area joins. Tags 3 and 17 are each
                                    ' shared by two categories, so those fields add up both
                                    ' categories.
                                    Select Case curInfo.priority
                                        Case 1 '梁
                                            moduleVolumeInfo.interZJModule += areaMeter
                                        Case 2 '垫层
                                            moduleVolumeInfo.interHJDModule += areaMeter
                                        Case 3 '马牙槎
                                            moduleVolumeInfo.interMtjModule += areaMeter
                                        Case 4 '垫块柱
                                            moduleVolumeInfo.interDlctModule += areaMeter
                                        Case 5 '砖垛
                                            moduleVolumeInfo.interZDModule += areaMeter
                                        Case 6 '支柱
                                            moduleVolumeInfo.interPoleModule += areaMeter
                                        Case 7 '构造柱
                                            moduleVolumeInfo.interJsjModule += areaMeter
                                        Case 8 '挡土墙，基础梁
                                            moduleVolumeInfo.interJCLModule += areaMeter
                                        Case 9 '条形基础
                                            moduleVolumeInfo.interTXJCModule += areaMeter
                                        Case 10 '筏形基础
                                            moduleVolumeInfo.interKJZModule += areaMeter
                                        Case 11 '桩
                                            moduleVolumeInfo.interQZModule += areaMeter
                                        Case 12 '地梁
                                            moduleVolumeInfo.interGirderModule += areaMeter
                                        Case 13 '圈梁
                                            moduleVolumeInfo.interLLModule += areaMeter
                                        Case 14 '积水坑
                                            moduleVolumeInfo.interTQModule += areaMeter
                                        Case 15 '楼板
                                            moduleVolumeInfo.interXJBModule += areaMeter
                                        Case 16 '低板
                                            moduleVolumeInfo.interDGModule += areaMeter
                                        Case 17 '电缆沟，设备基础
                                            moduleVolumeInfo.interDcModule += areaMeter
                                        Case 18 '坡道
                                            moduleVolumeInfo.interZMModule += areaMeter
                                    End Select
                                    ' A VB Collection throws when the same key is added twice, so
                                    ' the Contains test keeps each id string to one entry. This
                                    ' holds even when an id reappears across faces, graphics or
                                    ' categories.
                                    If col3DCheckId.Contains(curInfo.id.ToString) = False Then col3DCheckId.Add(curInfo.id, curInfo.id.ToString, Nothing, Nothing)
                                Next
                            Next
                        End If
                    End If
                Else
                    '与非平面相交，求体积 
                    If bfirst Then
                        '求需要的相交扣减实体
                        interZJModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterZJ, curSolidZJ, curDKColid, False)
                        interDBHJDModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterDBHJD, curSolidZJ, curDKColid, False)
                        interMTJModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterMtj, curSolidZJ, curDKColid, False)
                        interDLModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterDLJC, curSolidZJ, curDKColid, False)
                        interZDModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterZD, curSolidZJ, curDKColid, False)
                        interPoleModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterPole, curSolidZJ, curDKColid, False)
                        interJsjModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterJSJ, curSolidZJ, curDKColid, False)
                        interJCLModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterJCL, curSolidZJ, curDKColid, False)
                        interTXJCModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterTXJC, curSolidZJ, curDKColid, False)
                        interKJZModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterKJZ, curSolidZJ, curDKColid, False)
                        interQZModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterQZ, curSolidZJ, curDKColid, False)
                        interGirderModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterGirder, curSolidZJ, curDKColid, False)
                        interLLModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterLL, curSolidZJ, curDKColid, False)
                        interTQModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterTQ, curSolidZJ, curDKColid, False)
                        interXJBModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterXJB, curSolidZJ, curDKColid, False)
                        interDGModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterDG, curSolidZJ, curDKColid, False)
                        interDCModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterDC1, curSolidZJ, curDKColid, False)
                        interDC2ModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterDC2, curSolidZJ, curDKColid, False)
                        interZMModuleCheckIdCol = GetInterSolid(foundationInterElem.colInterZM1, curSolidZJ, curDKColid, False)
                        ' Set only after all the GetInterSolid calls finish. Those solids are
                        ' computed once against curSolidZJ and shared by every later non-planar
                        ' face.
                        bfirst = False
                    End If
                    ' For each non-planar face, GetNeedSubArea measures that face against each
                    ' category's intersecting solids, and the result is added to the same totals
                    ' the planar path uses. Ids found here are not added to col3DCheckId.
                    moduleVolumeInfo.interZJModule += GetNeedSubArea(curface, interZJModuleCheckIdCol, True)
                    moduleVolumeInfo.interHJDModule += GetNeedSubArea(curface, interDBHJDModuleCheckIdCol, True)
                    moduleVolumeInfo.interMtjModule += GetNeedSubArea(curface, interMTJModuleCheckIdCol, True)
                    moduleVolumeInfo.interDlctModule += GetNeedSubArea(curface, interDLModuleCheckIdCol, True)
                    moduleVolumeInfo.interZDModule += GetNeedSubArea(curface, interZDModuleCheckIdCol, True)
                    moduleVolumeInfo.interPoleModule += GetNeedSubArea(curface, interPoleModuleCheckIdCol, True)
                    moduleVolumeInfo.interJsjModule += GetNeedSubArea(curface, interJsjModuleCheckIdCol, True)
                    moduleVolumeInfo.interJCLModule += GetNeedSubArea(curface, interJCLModuleCheckIdCol, True)
                    moduleVolumeInfo.interTXJCModule += GetNeedSubArea(curface, interTXJCModuleCheckIdCol, True)
                    moduleVolumeInfo.interKJZModule += GetNeedSubArea(curface, interKJZModuleCheckIdCol, True)
                    moduleVolumeInfo.interQZModule += GetNeedSubArea(curface, interQZModuleCheckIdCol, True)
                    moduleVolumeInfo.interGirderModule += GetNeedSubArea(curface, interGirderModuleCheckIdCol, True)
                    moduleVolumeInfo.interLLModule += GetNeedSubArea(curface, interLLModuleCheckIdCol, True)
                    moduleVolumeInfo.interTQModule += GetNeedSubArea(curface, interTQModuleCheckIdCol, True)
                    moduleVolumeInfo.interXJBModule += GetNeedSubArea(curface, interXJBModuleCheckIdCol, True)
                    moduleVolumeInfo.interDGModule += GetNeedSubArea(curface, interDGModuleCheckIdCol, True)
                    moduleVolumeInfo.interDcModule += GetNeedSubArea(curface, interDCModuleCheckIdCol, True)
                    ' DC2's area is added to interDcModule as well, matching the shared priority
                    ' 17 in the planar path.
                    moduleVolumeInfo.interDcModule += GetNeedSubArea(curface, interDC2ModuleCheckIdCol, True)
                    moduleVolumeInfo.interZMModule += GetNeedSubArea(curface, interZMModuleCheckIdCol, True)
                End If
            Next
        End If
        ' Runs whenever the early return was not taken, whether or not any face was processed. It
        ' passes curEle from the enclosing class together with the curDKColid built up across all
        ' categories.
        AddErrorInfo(curEle, curDKColid, calcItem) '添加计算失败单元
        ' Returns totals summed over all faces. A category that never overlapped keeps its
        ' starting value.
        Return moduleVolumeInfo
    End Function
#End Region

End Class
