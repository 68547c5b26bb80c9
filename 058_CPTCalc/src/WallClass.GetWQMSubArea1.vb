' Works out, for one face of a wall solid, how much of that face's area is covered by each kind of
' neighbouring element, and picks the wall side face and half-solid that such a calculation can
' run on. GetSideFace1 cuts the wall's solid in half along its location line and returns the
' planar face lying on the cut. GetWQMSubArea1 splits every group of intersecting elements in
' TWallInterElem into intersecting and differing solids, flattens the face into 2D area pieces and
' tags the overlaps with priority codes. It then resolves those overlaps and adds each resulting
' area to the matching total of a TWallModuleInfo, recording every contributing element id in a
' shared collection.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports TJTrans3D
Imports CptLib
Imports BaseLib.DObjectFilter
Imports CPTCalc.CalcStairs
Imports System.Runtime.InteropServices
Imports ComponentLib.ComponentClass
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


#Region "基本体"
#Region "旧的模块求解"
    ''' <summary>
    ''' 获取预制面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="curFace"></param>
    ''' <param name="lineGraphy"></param>
    ''' <param name="isDedGirderEnd"></param>
    ''' <param name="decInterElem"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <param name="McdSideArea">模板面积</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWQMSubArea1(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFace As Face, ByVal lineGraphy As CadLib.GraphicsBlock,
                                  ByVal isDedGirderEnd As Boolean, ByVal isDedGirder As Boolean, ByVal decInterElem As TWallInterElem, ByVal col3DCheckId As Collection,
                                  ByVal countItem As String, ByRef McdSideArea As Double, ByRef wallply As Double) As TWallModuleInfo

        ' Every total in this result starts untouched and only grows by addition below, so any
        ' early return hands back a result with no area added.
        Dim retValue As New TWallModuleInfo

        ' With no face there is nothing to project, so no intersection work is done at all.
        If curFace Is Nothing Then
            Return retValue
        End If
        ' The same solid is handed to every split call below, so all categories are measured
        ' against one shape.
        Dim tmpSolid As Solid = curSolid

        ' One collection is passed to every split call, so whatever one call puts into it is
        ' visible to the calls after it; the order of the calls therefore matters.
        Dim tmpColl As New Collection
        Dim tmpInterPoleSolid As New List(Of SolidInfo)
        Dim tmpDiffPoleSolid As New List(Of SolidInfo)
        ' For each element group the helper fills two lists: solids that intersect the wall solid,
        ' and solids built from the difference. Later steps project these lists onto the face.
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterPole, tmpInterPoleSolid, tmpDiffPoleSolid, tmpColl)

        Dim tmpGirderInterSolid As New List(Of SolidInfo)
        Dim tmpDiffGirderSolid As New List(Of SolidInfo)

        ' Unlike the generic split, the girder variant also takes the line graphics and both
        ' girder-end flags, so its results can depend on them.
        GetInterAndDiffSolidL(tmpSolid, decInterElem.colInterGirder, lineGraphy, isDedGirderEnd, isDedGirder, tmpGirderInterSolid, tmpDiffGirderSolid, tmpColl)

        Dim tmpBoardInterSolid As New List(Of SolidInfo)
        Dim tmpDiffBoardSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterBoard, tmpBoardInterSolid, tmpDiffBoardSolid, tmpColl)

        Dim tmpInterMCDSolid As New List(Of SolidInfo)
        Dim tmpDiffMCDSolid As New List(Of SolidInfo)
        Dim tmpInterSysMCDSolid As New List(Of SolidInfo)
        ' This variant fills one more list than the others, placed before the intersect and
        ' difference lists in its argument order.
        GetInterAndDiffSolidMCD1(tmpSolid, decInterElem.colInterMCD, tmpInterSysMCDSolid, tmpInterMCDSolid, tmpDiffMCDSolid, tmpColl)

        Dim tmpInterYZZSolid As New List(Of SolidInfo)
        Dim tmpDiffYZZSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZZSolid As New List(Of SolidInfo)
        ' Several categories use their own split helper, while others, such as the one below, use
        ' the generic GetInterAndDiffSolid; changing a category's helper changes how its solids
        ' are produced.
        GetInterAndDiffSolidYZZ(tmpSolid, decInterElem.colInterYZZ, tmpInterYZZSolid, tmpDiffYZZSolid, tmpColl)
        Dim tmpInterYZLSolid As New List(Of SolidInfo)
        Dim tmpDiffYZLSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZLSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZL(tmpSolid, decInterElem.colInterYZL, tmpInterYZLSolid, tmpDiffYZLSolid, tmpColl)

        Dim tmpInterYZQSolid As New List(Of SolidInfo)
        Dim tmpDiffYZQSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZQSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(tmpSolid, decInterElem.colInterYZQ, tmpInterYZQSolid, tmpDiffYZQSolid, tmpColl)

        Dim tmpInterYZBSolid As New List(Of SolidInfo)
        Dim tmpDiffYZBSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(tmpSolid, decInterElem.colInterYZB, tmpInterYZBSolid, tmpDiffYZBSolid, tmpColl)

        Dim tmpInterYZYTBSolid As New List(Of SolidInfo)
        Dim tmpDiffYZYTBSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZYTBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(tmpSolid, decInterElem.colInterYZYTB, tmpInterYZYTBSolid, tmpDiffYZYTBSolid, tmpColl)

        Dim tmpInterYZKTBSolid As New List(Of SolidInfo)
        Dim tmpDiffYZKTBSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZKTBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(tmpSolid, decInterElem.colInterYZKTB, tmpInterYZKTBSolid, tmpDiffYZKTBSolid, tmpColl)

        Dim tmpInterYZLTSolid As New List(Of SolidInfo)
        Dim tmpDiffYZLTSolid As New List(Of SolidInfo)
        Dim tmpInterSysYZLTSolid As New List(Of SolidInfo)
        ' From this group on, each category goes through the generic split with the same shared
        ' collection.
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterYZLT, tmpInterYZLTSolid, tmpDiffYZLTSolid, tmpColl)

        Dim tmpInterYZNEQSolid As New List(Of SolidInfo)
        Dim tmpDiffYZNEQSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterYZNEQ, tmpInterYZNEQSolid, tmpDiffYZNEQSolid, tmpColl)


        Dim tmpInterZDSolid As New List(Of SolidInfo)
        Dim tmpDiffZDSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterZD, tmpInterZDSolid, tmpDiffZDSolid, tmpColl)

        Dim tmpInterMTJSolid As New List(Of SolidInfo)
        Dim tmpDiffMTJSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterMTJ, tmpInterMTJSolid, tmpDiffMTJSolid, tmpColl)

        Dim tmpInterJSJSolid As New List(Of SolidInfo)
        Dim tmpDiffJSJSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterJSJ, tmpInterJSJSolid, tmpDiffJSJSolid, tmpColl)

        Dim tmpInterJCLSolid As New List(Of SolidInfo)
        Dim tmpDiffJCLSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterJCL, tmpInterJCLSolid, tmpDiffJCLSolid, tmpColl)

        Dim tmpInterSBJCSolid As New List(Of SolidInfo)
        Dim tmpDiffSBJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterSBJC, tmpInterSBJCSolid, tmpDiffSBJCSolid, tmpColl)

        Dim tmpInterTXJCSolid As New List(Of SolidInfo)
        Dim tmpDiffTXJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterTXJC, tmpInterTXJCSolid, tmpDiffTXJCSolid, tmpColl)

        Dim tmpInterDLJCSolid As New List(Of SolidInfo)
        Dim tmpDiffDLJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterDLJC, tmpInterDLJCSolid, tmpDiffDLJCSolid, tmpColl)

        Dim tmpInterZMSolid As New List(Of SolidInfo)
        Dim tmpDiffZMSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterZM, tmpInterZMSolid, tmpDiffZMSolid, tmpColl)

        Dim tmpInterHJDSolid As New List(Of SolidInfo)
        Dim tmpDiffHJDSolid As New List(Of SolidInfo)
        ' This category has its own helper, while the categories around it use the generic one.
        GetInterAndDiffSolidHJD(tmpSolid, decInterElem.colInterHJD, tmpInterHJDSolid, tmpDiffHJDSolid, tmpColl)

        Dim tmpInterTWallModuleSolid As New List(Of SolidInfo)
        Dim tmpDiffTWallModuleSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterTWall1, tmpInterTWallModuleSolid, tmpDiffTWallModuleSolid, tmpColl)

        Dim tmpInterStairsLandingSolid As New List(Of SolidInfo)
        Dim tmpDiffStairsLandingSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterStairsLanding, tmpInterStairsLandingSolid, tmpDiffStairsLandingSolid, tmpColl)

        Dim tmpInterStairsSolid As New List(Of SolidInfo)
        Dim tmpDiffStairsSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterStairs, tmpInterStairsSolid, tmpDiffStairsSolid, tmpColl)

        Dim tmpInterYXSolid As New List(Of SolidInfo)
        Dim tmpDiffYXSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterYX, tmpInterYXSolid, tmpDiffYXSolid, tmpColl)

        Dim tmpInterLJYSolid As New List(Of SolidInfo)
        Dim tmpDiffLJYSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterLJY, tmpInterLJYSolid, tmpDiffLJYSolid, tmpColl)

        Dim tmpInterLBSolid As New List(Of SolidInfo)
        Dim tmpDiffLBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(tmpSolid, decInterElem.colInterLB, tmpInterLBSolid, tmpDiffLBSolid, tmpColl)

        ' These locals hold the face's local coordinate frame that GetRelativeCoordinate fills in.
        ' They are copied into mTJAxis so that non-horizontal faces can be flattened in that
        ' frame.
        Dim tmpXDir As Autodesk.Revit.DB.Line = Nothing
        Dim tmpYDir As Autodesk.Revit.DB.Line = Nothing
        Dim tmpOriginPoint As XYZ = Nothing
        Dim tmpVectorX As XYZ = Nothing
        Dim tmpVectorY As XYZ = Nothing
        ' Nothing below reassigns these two offsets, so the axis object always gets 0 for xRef and
        ' yRef.
        Dim tmpXRef As Double = 0
        Dim tmpYRef As Double = 0
        ' The reference string starts as the text of the origin point; GetRelativeCoordinate takes
        ' it as an argument and may change it.
        Dim tmpXYZRef As String = GetXYZString(XYZ.Zero)
        Dim mTJAxis As New MTJClass.AxisInformation
        ' Only planar faces are measured; for a curved face the method skips straight to returning
        ' the untouched result.
        If TypeOf curFace Is PlanarFace Then

            Dim m_Purlin As Boolean = False
            ' A face counts as horizontal when the Z part of its normal is within PRECISION of +1
            ' or -1. For example, a normal of (0, 0, -1) gives |-1 - (-1)| = 0 and sets the flag.
            ' Sampling one UV point is enough because a planar face has one normal everywhere.
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                m_Purlin = True
            End If

            ' When no local frame can be built for the face, the method returns the empty result
            ' instead of flattening the face without axes.
            If CalcGeometry3D.GetRelativeCoordinate(curFace, tmpXDir, tmpYDir, tmpOriginPoint, tmpVectorX, tmpVectorY, tmpXYZRef) = False Then
                Return retValue
            End If
            mTJAxis.axisX = tmpXDir
            mTJAxis.axisY = tmpYDir
            mTJAxis.originPt = tmpOriginPoint
            mTJAxis.vectorX = tmpVectorX
            mTJAxis.vectorY = tmpVectorY
            mTJAxis.yRef = tmpYRef
            mTJAxis.xRef = tmpXRef
            mTJAxis.xyzRef = tmpXYZRef
            Dim graphies() As GraphicsWithHole = Nothing
            ' Horizontal faces are flattened without the axis object, and all other faces are
            ' flattened in the local frame built above. The same flag is then passed to every
            ' parameter call so that they use the matching projection.
            If m_Purlin Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, graphies)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, mTJAxis, graphies)
            End If
            ' No 2D pieces means no area to distribute.
            If graphies Is Nothing Then
                Return retValue
            End If

            ' A face can flatten into several pieces with holes; each piece is resolved on its own
            ' and its areas are added to the same totals.
            For Each areaGraphy As GraphicsWithHole In graphies
                Dim graphyParamInfoList As List(Of BasicOverObjClass1) = Nothing
                ' The first eight categories all share priority code 1 and append to the same
                ' list. They are told apart only later, by the component class name of the element
                ' id.
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZZSolid, tmpInterYZZSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZLSolid, tmpInterYZLSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZQSolid, tmpInterYZQSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZBSolid, tmpInterYZBSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZYTBSolid, tmpInterYZYTBSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZKTBSolid, tmpInterYZKTBSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZLTSolid, tmpInterYZLTSolid, mTJAxis, 1, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYZNEQSolid, tmpInterYZNEQSolid, mTJAxis, 1, graphyParamInfoList)

                ' From here each category has its own priority code from 2 to 15. The code is the
                ' only thing that later decides which total an overlap area goes to, so a code
                ' must match its Case below.
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffMTJSolid, tmpInterMTJSolid, mTJAxis, 2, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffDLJCSolid, tmpInterDLJCSolid, mTJAxis, 3, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffZDSolid, tmpInterZDSolid, mTJAxis, 4, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffJSJSolid, tmpInterJSJSolid, mTJAxis, 5, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffJCLSolid, tmpInterJCLSolid, mTJAxis, 6, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffTXJCSolid, tmpInterTXJCSolid, mTJAxis, 7, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffSBJCSolid, tmpInterSBJCSolid, mTJAxis, 8, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffZMSolid, tmpInterZMSolid, mTJAxis, 9, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffPoleSolid, tmpInterPoleSolid, mTJAxis, 10, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffHJDSolid, tmpInterHJDSolid, mTJAxis, 11, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffTWallModuleSolid, tmpInterTWallModuleSolid, mTJAxis, 12, graphyParamInfoList)
                ' This overload takes only the difference list, so for this category and codes 16
                ' to 20 no intersect list is used.
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffGirderSolid, mTJAxis, 13, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffBoardSolid, tmpBoardInterSolid, mTJAxis, 14, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffMCDSolid, tmpInterMCDSolid, mTJAxis, 15, graphyParamInfoList)

                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffStairsSolid, mTJAxis, 16, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffStairsLandingSolid, mTJAxis, 17, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffYXSolid, mTJAxis, 18, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffLJYSolid, mTJAxis, 19, graphyParamInfoList)
                GetAreaGraphyParam(areaGraphy, curFace, m_Purlin, tmpDiffLBSolid, mTJAxis, 20, graphyParamInfoList)


                ' An area piece with no result adds nothing, and the next piece is looked at.
                If graphyParamInfoList Is Nothing OrElse graphyParamInfoList.Count = 0 Then
                    Continue For
                End If
                ' The area piece itself enters the overlap resolution with priority 0, below every
                ' category code from 1 to 20.
                Dim curbbi1 As New BasicOverObjClass1
                curbbi1.priority = 0
                curbbi1.obj = areaGraphy
                Dim outInfoList As List(Of BasicOverObjClass) = Nothing
                ' GetModuleOverObj takes the piece and all the tagged overlaps and returns the
                ' objects whose priority codes and areas are summed below.
                GetModuleOverObj(curbbi1, graphyParamInfoList, outInfoList)
                If outInfoList Is Nothing OrElse outInfoList.Count = 0 Then
                    Continue For
                End If
                For Each out As BasicOverObjClass In outInfoList
                    ' The raw area is divided by 1000 twice; for example, a CalcArea of 2,500,000
                    ' gives 2.5.
                    Dim areaValue As Double = out.obj.CalcArea / 1000 / 1000
                    ' A priority code outside 1 to 20 matches no Case, so its area is dropped, but
                    ' its id is still recorded below.
                    Select Case out.priority
                        Case 1
                            ' For code 1 the element is looked up in the active document by id,
                            ' and its class name is compared with the known module names. A name
                            ' matching none of them adds no area.
                            Dim moduleNameTmp As String =
                                MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(out.id)), PubModule.m_doc, "圆形模块")
                            If moduleNameTmp = ModuleYuanXingNameString Then
                                retValue.interYZZModule += areaValue
                            ElseIf moduleNameTmp = YZLModuleName Then
                                retValue.interYZLModule += areaValue
                            ElseIf moduleNameTmp = YZQJModuleName OrElse moduleNameTmp = YZQSModuleName Then
                                retValue.interYZQModule += areaValue
                            ElseIf moduleNameTmp = YZNEQModuleName Then
                                retValue.interYZNEQModule += areaValue
                            ElseIf moduleNameTmp = YZBModuleString Then
                                retValue.interYZBModule += areaValue
                            ElseIf moduleNameTmp = YZYTBModuleName Then
                                retValue.interYZYTBModule += areaValue
                            ElseIf moduleNameTmp = YZKTBModuleName Then
                                retValue.interYZKTBModule += areaValue
                            ElseIf moduleNameTmp = LTModuleName Then
                                retValue.interYZLTModule += areaValue
                            End If
                        Case 2
                            retValue.interMTJModule += areaValue
                        Case 3
                            retValue.interDLJCModule += areaValue
                        Case 4
                            retValue.interZDModule += areaValue
                        Case 5
                            retValue.interJSJModule += areaValue
                        Case 6
                            retValue.interJCLModule += areaValue
                        Case 7
                            retValue.interTXJCModule += areaValue
                        Case 8
                            retValue.interSBJCModule += areaValue
                        Case 9
                            retValue.interZMModule += areaValue
                        Case 10
                            retValue.interPoleModule += areaValue
                        Case 11
                            retValue.interHJDModule += areaValue
                        Case 12
                            retValue.interTWallModule += areaValue
                        Case 13
                            retValue.interGirderModule += areaValue
                        Case 14
                            retValue.interBoardModule += areaValue
                        Case 15
                            retValue.interMCDModule += areaValue
                        Case 16
                            retValue.interStairsModule += areaValue
                        Case 17
                            retValue.interStairsLandingModule += areaValue
                        Case 18
                            retValue.interYXModule += areaValue
                        Case 19
                            retValue.interLJYModule += areaValue
                        Case 20
                            retValue.interLBModule += areaValue
                    End Select
                    ' A VB Collection throws when a key that already exists is added again, so the
                    ' id string is checked first. Each element id is therefore recorded once,
                    ' however many pieces or faces it touches.
                    If col3DCheckId.Contains(out.id.ToString()) = False Then
                        col3DCheckId.Add(out.id, out.id.ToString())
                    End If
                Next
            Next
        End If

        ' The totals hold the sums over all pieces of this one face; the caller must combine
        ' results for several faces.
        Return retValue


    End Function

    ''' <summary>
    ''' 获取墙的侧面
    ''' </summary>
    ''' <param name="curEle"></param>
    ''' <param name="wList"></param>
    ''' <param name="decSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetSideFace1(ByVal curEle As Element, ByVal wList As List(Of Wall), ByRef decSolid As Solid) As Face
        ' All solids of the element at fine detail level are merged into one, so the cut below
        ' acts on the whole wall body.
        Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        ' Both a merged solid and a curve location are needed; otherwise nothing is returned and
        ' decSolid is left as the caller passed it.
        If unionSolid Is Nothing OrElse Not TypeOf curEle.Location Is LocationCurve Then
            Return Nothing
        End If
        Dim locCurve As Curve = CType(curEle.Location, LocationCurve).Curve
        ' For an arc or other non-line location the wall is not cut: decSolid becomes the whole
        ' merged solid, and the exterior side face comes from the helper.
        If Not TypeOf locCurve Is Autodesk.Revit.DB.Line Then
            decSolid = unionSolid
            Return CalcGeometry3D.GetWallExteriorSideFace(curEle)
        End If
        ' The direction is the full chord from start to end, not a unit vector, so its length is
        ' divided out where a distance is needed.
        Dim startPt As XYZ = locCurve.GetEndPoint(0)
        Dim dirVec As XYZ = locCurve.GetEndPoint(1) - startPt
        Dim midPt As XYZ = locCurve.Evaluate(0.5, True)
        ' By default the cut normal is horizontal and perpendicular to the wall. For a wall
        ' running along +X, (1,0,0) × (0,0,1) gives (0,-1,0).
        Dim normalVec As XYZ = dirVec.CrossProduct(XYZ.BasisZ)
        ' The first wall in the list whose midpoint lies off this wall's location line replaces
        ' the default: the cut then passes through the foot of the perpendicular, and the normal
        ' points toward that wall.
        If wList IsNot Nothing AndAlso wList.Count > 0 Then
            For Each otherElem As Element In wList
                If TypeOf otherElem Is Wall Then
                    Dim otherMidPt As XYZ = CType(otherElem.Location, LocationCurve).Curve.Evaluate(0.5, True)
                    ' This projects the other midpoint onto the line. With start (0,0,0), end
                    ' (10,0,0) and other midpoint (4,3,0), the projection is 40 / 10 = 4, the foot
                    ' is (4,0,0) and the offset is (0,3,0).
                    Dim projLength As Double = dirVec.DotProduct(otherMidPt - locCurve.GetEndPoint(0)) / dirVec.GetLength()
                    Dim footPt As XYZ = startPt + projLength * dirVec.Normalize()
                    Dim offsetVec As XYZ = otherMidPt - footPt
                    ' Walls whose midpoint lies on the line, within Precision2, give no usable
                    ' direction and are skipped, so the loop moves on to the next one.
                    If offsetVec.GetLength() > ComponentLib.GeometryMath.Precision2 Then
                        midPt = footPt
                        normalVec = offsetVec
                        Exit For
                    End If
                End If
            Next
        End If
        ' The plane contains the wall's location line and is vertical, because the normal has no Z
        ' part in the default case and in the case where both midpoints are at the same height.
        Dim cutPlane As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(normalVec, midPt)
        ' CutWithHalfSpace keeps the part of the solid on the side that the plane normal points
        ' to. In the example above, that is the half facing the wall at (4,3,0).
        decSolid = BooleanOperationsUtils.CutWithHalfSpace(unionSolid, cutPlane)
        If decSolid Is Nothing Then
            Return Nothing
        End If
        Dim sideFace As Face = Nothing
        ' The side face is the first vertical planar face that passes through midPt, within
        ' PRECISION, which is in practice the new face left by the cut. The absolute value allows
        ' for a signed distance.
        For Each tmpFace As Face In decSolid.Faces
            If TypeOf tmpFace Is PlanarFace AndAlso Math.Abs(tmpFace.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION AndAlso
                Math.Abs(CalcGeometry3D.CalcPointToFaceDistance(CType(tmpFace, PlanarFace), midPt)) < PRECISION Then
                sideFace = tmpFace
                Exit For
            End If
        Next
        ' If no face passes both tests, Nothing is returned while decSolid still holds the cut
        ' half-solid.
        Return sideFace
    End Function

#End Region
#End Region


End Class
