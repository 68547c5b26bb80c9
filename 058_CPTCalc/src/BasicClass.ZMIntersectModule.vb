' Measures how much of a column-cap solid's faces is covered by surrounding foundation members and
' splits that area by member category. GetZMIntersectModule splits the solid against each category
' of elements held in a FoundationInterElem and turns every planar face into 2D outlines. It tags
' the overlapping pieces with priority codes 1 to 19 and hands them to GetZMModuleOverObj. That
' routine draws all outlines, finds the closed sub-regions and decides which piece owns each one.
' The owned areas are summed per code into a VolumeModuleInfo, and the owning element ids are
' collected in the caller's collection. FilterZMIntersectElement and IsZMSolidIntersect are
' separate entry points: they keep the elements whose elevation range passes IsCross and split
' them by whether their solids really overlap the host.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports CptLib
Imports GraphicsMathLib
Imports Func
Imports CadLib
Imports CommonLib
Partial Public Class BasicClass
    Inherits BaseGraphy
    '与柱帽的相交模数
    Protected Function GetZMIntersectModule(ByVal curSolid As Solid, ByVal curModuleFaceArr As List(Of Face), ByVal foundationInterElem As FoundationInterElem _
                                           , ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo

        ' The result is built only by accumulation: moduleInfo keeps whatever New VolumeModuleInfo
        ' holds until the Select Case further down adds areas to it, so a solid with no usable
        ' faces or no overlaps comes back unchanged.
        Dim moduleInfo As New VolumeModuleInfo

        ' Any missing input returns the fresh result at once. col3DCheckId gets no such test, so
        ' callers must pass a live Collection whenever an overlap can be found, because ids are
        ' added to it below.
        If curSolid Is Nothing OrElse foundationInterElem Is Nothing OrElse curModuleFaceArr Is Nothing Then
            Return moduleInfo
        End If
        Dim calcSolid As Solid = curSolid

        Dim colCheckElemId As New Collection
        Dim colErrorElm As New Collection

        '获取与筏板的相交模型、差集
        Dim interFSList As New List(Of SolidInfo)
        Dim diffFSList As New List(Of SolidInfo)
        Dim planterFSList As New List(Of SolidInfo)
        ' Each GetInterAndDiffSolid call below fills one pair of lists for one category of
        ' elements in foundationInterElem, the first named for the intersection and the second for
        ' the difference. colErrorElm is shared by every call and is handed to AddErrorInfo at the
        ' end.
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterZJ, interFSList, diffFSList, colErrorElm, False)
        '获取与孔的相交模型、差集
        Dim interHJDList As New List(Of SolidInfo)
        Dim diffHJDList As New List(Of SolidInfo)
        Dim planterHJDList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterDBHJD, interHJDList, diffHJDList, colErrorElm, False)
        '获取与mtj的相交模型、差集
        Dim interMtjList As New List(Of SolidInfo)
        Dim diffMtjList As New List(Of SolidInfo)
        Dim planterMtjList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterMtj, interMtjList, diffMtjList, colErrorElm, False)

        '获取与楼板边的相交模型、差集
        Dim interSlabEdgeList As New List(Of SolidInfo)
        Dim diffSlabEdgeList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterSlabEdge, interSlabEdgeList, diffSlabEdgeList, colErrorElm, False)
        '获取与单立基础的相交模型、差集
        Dim interDLJCList As New List(Of SolidInfo)
        Dim diffDLJCList As New List(Of SolidInfo)
        Dim planterDLJCList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterDLJC, interDLJCList, diffDLJCList, colErrorElm, False)
        '获取与单立基础的diff
        Dim colSolidListForDiffDLJC As New List(Of SolidInfo)
        Dim colDiffListForInterDLJC As New List(Of SolidInfo)
        ' Some categories are split twice, once from a colInter collection and once from a colDiff
        ' collection, and the two results later enter the overlay under different priority codes,
        ' here 1 for diffDLJCList and 5 for colSolidListForDiffDLJC.
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffDLJC, colSolidListForDiffDLJC, colDiffListForInterDLJC, colErrorElm, False)

        '获取与集水坑的相交模型、差集
        Dim interJSKList As New List(Of SolidInfo)
        Dim diffJSKList As New List(Of SolidInfo)
        Dim planterJSKList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterZD, interJSKList, diffJSKList, colErrorElm, False)
        '获取与集水坑的相交模型、差集
        Dim colSolidListZD As New List(Of SolidInfo)
        Dim colDiffListForInterZD As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffZD, colSolidListZD, colDiffListForInterZD, colErrorElm, False)
        '获取与柱墩的相交模型、差集
        Dim interPoleList As New List(Of SolidInfo)
        Dim diffPoleList As New List(Of SolidInfo)
        Dim planterPoleList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterPole, interPoleList, diffPoleList, colErrorElm, False)
        '获取与结构加腋的相交模型、差集
        Dim interJSJList As New List(Of SolidInfo)
        Dim diffJSJList As New List(Of SolidInfo)
        Dim planterJsjList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterJSJ, interJSJList, diffJSJList, colErrorElm, False)

        '获取与结构加腋的相交模型、差集
        Dim colSolidListForDiffJSJ As New List(Of SolidInfo)
        Dim colDiffListForInterJSJ As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffJSJ, colSolidListForDiffJSJ, colDiffListForInterJSJ, colErrorElm, False)
        '获取与基础连梁的相交模型、差集
        Dim interJCLList As New List(Of SolidInfo)
        Dim diffJCLList As New List(Of SolidInfo)
        Dim planterJclList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterJCL, interJCLList, diffJCLList, colErrorElm, False)
        '获取与基础连梁的差集
        Dim colSolidListForDiffJCL As New List(Of SolidInfo)
        Dim colDiffListForInterJCL As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffJCL, colSolidListForDiffJCL, colDiffListForInterJCL, colErrorElm, False)

        '获取与条形基础的相交模型、差集
        Dim interTxjcList As New List(Of SolidInfo)
        Dim diffTxjcList As New List(Of SolidInfo)
        Dim planterTxjcList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterTXJC, interTxjcList, diffTxjcList, colErrorElm, False)
        '获取与条形基础的相交模型、差集
        Dim colSolidListForDiffTxjc As New List(Of SolidInfo)
        Dim colDiffListForInterTxjc As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffTXJC, colSolidListForDiffTxjc, colDiffListForInterTxjc, colErrorElm, False)


        '获取与框架柱的相交模型、差集
        Dim interKjzList As New List(Of SolidInfo)
        Dim diffKjzList As New List(Of SolidInfo)
        Dim planterKjzList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterKJZ, interKjzList, diffKjzList, colErrorElm, False)

        '获取与区域的相交模型、差集
        Dim interQYList As New List(Of SolidInfo)
        Dim diffQYList As New List(Of SolidInfo)
        Dim planterQYList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterQZ, interQYList, diffQYList, colErrorElm, False)

        '获取与基础梁的相交模型、差集
        Dim interGirderList As New List(Of SolidInfo)
        Dim diffGirderList As New List(Of SolidInfo)
        Dim planterGirderList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterGirder, interGirderList, diffGirderList, colErrorElm, False)

        '获取与基础梁的相交模型、差集
        Dim interLLList As New List(Of SolidInfo)
        Dim diffLLList As New List(Of SolidInfo)
        Dim planterLLList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterLL, interLLList, diffLLList, colErrorElm, False)

        '获取与说明文字的相交模型、差集
        Dim interTextList As New List(Of SolidInfo)
        Dim diffTextList As New List(Of SolidInfo)
        Dim planterTextList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterTQ, interTextList, diffTextList, colErrorElm, False)

        '获取与虚基坑的相交模型、差集
        Dim interXJBList As New List(Of SolidInfo)
        Dim diffXJBList As New List(Of SolidInfo)
        Dim planterXJBList As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterXJB, interXJBList, diffXJBList, colErrorElm, False)

        '获取与底钢筋的相交模型与差集
        Dim colSolidListForDiffDG As New List(Of SolidInfo)
        Dim colDiffListForInterDG As New List(Of SolidInfo)
        Dim colPlanterListForInterDG As New List(Of SolidInfo)
        ' The bottom-bar collection goes through GetDGInterAndDiffSolid instead of the general
        ' splitter and takes no final Boolean flag; its two lists later enter the overlay together
        ' under code 17.
        GetDGInterAndDiffSolid(calcSolid, foundationInterElem.colInterDG, colSolidListForDiffDG, colDiffListForInterDG, colErrorElm)

        '获取与底筋层的相交模型与差集
        Dim colSolidListForDiffDC As New List(Of SolidInfo)
        Dim colDiffListForInterDC As New List(Of SolidInfo)
        Dim colPlanterListForInterDC As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterDC1, colSolidListForDiffDC, colDiffListForInterDC, colErrorElm, False)

        '获取与底筋层的差集
        Dim colSolidListDC As New List(Of SolidInfo)
        Dim colDiffListForDiffDC As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colDiffDC, colSolidListDC, colDiffListForDiffDC, colErrorElm, False)

        '获取与柱帽的相交模型、差集
        Dim colSolidListForDiffDC1 As New List(Of SolidInfo)
        Dim colDiffListForInterDC1 As New List(Of SolidInfo)
        Dim colPlanterListForInterDC1 As New List(Of SolidInfo)
        ' The two column-cap collections colInterZM1 and colInterZM2 are split separately, but
        ' both results are later tagged with code 19, so their areas end up in the same
        ' interZMModule total.
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterZM1, colSolidListForDiffDC1, colDiffListForInterDC1, colErrorElm, False)

        '获取与柱帽的相交模型、差集
        Dim colSolidListForDiffDC2 As New List(Of SolidInfo)
        Dim colDiffListForInterDC2 As New List(Of SolidInfo)
        Dim colPlanterListForInterDC2 As New List(Of SolidInfo)
        GetInterAndDiffSolid(calcSolid, foundationInterElem.colInterZM2, colSolidListForDiffDC2, colDiffListForInterDC2, colErrorElm, False)


        ' Local axis state is filled per face by GetRelativeCoordinate; xRef and yRef stay 0.0
        ' throughout and are copied into axisInfo as they are.
        Dim curLine1 As Line = Nothing
        Dim curLine2 As Line = Nothing
        Dim curPt As XYZ = Nothing
        Dim curVectorX As XYZ = Nothing
        Dim curVectorY As XYZ = Nothing
        Dim xRef As Double = 0.0
        Dim yRef As Double = 0.0
        Dim xyzRef As String = "动力设备"
        Dim axisInfo As New MTJClass.AxisInformation

        ' Only PlanarFace instances are measured; any other face type is skipped and contributes
        ' neither area nor ids.
        If curModuleFaceArr IsNot Nothing AndAlso curModuleFaceArr.Count > 0 Then
            For Each curFace As Face In curModuleFaceArr
                If TypeOf curFace Is PlanarFace Then

                    ' A face counts as horizontal when the Z component of its normal at UV (0.5,
                    ' 0.5) lies within PRECISION of +1 or -1, e.g. a normal of (0, 0, -1). A
                    ' planar face has the same normal everywhere, so one sample is enough.
                    Dim isPlanarFace As Boolean = False
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION _
                        OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isPlanarFace = True
                    End If

                    ' Faces for which no local frame can be built are skipped entirely, so they
                    ' add neither area nor ids to the result.
                    If CalcGeometry3D.GetRelativeCoordinate(curFace, curLine1, curLine2, curPt, curVectorX, curVectorY, xyzRef) Then

                        '坐标轴
                        axisInfo.axisX = curLine1
                        axisInfo.axisY = curLine2
                        axisInfo.originPt = curPt
                        axisInfo.vectorX = curVectorX
                        axisInfo.vectorY = curVectorY
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        ' Horizontal faces are converted straight to outlines, while sloped or
                        ' vertical faces are mapped through the local axes in axisInfo before
                        ' conversion.
                        Dim curModuleFaceAreaGraphyArr As GraphicsWithHole() = Nothing
                        If isPlanarFace Then
                            CalcTransform.TransformFaceToAreaGraphy(curFace, curModuleFaceAreaGraphyArr)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, curModuleFaceAreaGraphyArr)
                        End If

                        ' One face may yield several outlines with holes; each is overlaid and
                        ' measured on its own, with a fresh colOverObj.
                        If curModuleFaceAreaGraphyArr IsNot Nothing Then
                            For Each curModuleFaceAreaGraphy As GraphicsWithHole In curModuleFaceAreaGraphyArr
                                Dim colOverObj As List(Of BasicOverObjClass1) = Nothing

                                ' Each call overlays one list of solids onto this outline and
                                ' appends the overlapping pieces to colOverObj, tagged with the
                                ' given priority code. Several difference lists share code 1. The
                                ' code later decides which field of moduleInfo receives the area,
                                ' and GetZMModuleOverObj sorts colOverObj before using it.
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffMtjList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffDLJCList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffJSKList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffJSJList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffJCLList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffTxjcList, axisInfo, 1, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colDiffListForInterDC, axisInfo, 1, colOverObj)
                                ' The overload taking two lists is used where both the difference
                                ' and the intersection results of a category take part, e.g. the
                                ' raft lists here under code 2.
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffFSList, interFSList, axisInfo, 2, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffHJDList, interHJDList, axisInfo, 3, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, interSlabEdgeList, axisInfo, 4, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListForDiffDLJC, axisInfo, 5, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListZD, axisInfo, 6, colOverObj)

                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffPoleList, interPoleList, axisInfo, 7, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListForDiffJSJ, axisInfo, 8, colOverObj)

                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListForDiffJCL, axisInfo, 9, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListForDiffTxjc, axisInfo, 10, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffKjzList, interKjzList, axisInfo, 11, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffQYList, interQYList, axisInfo, 12, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffGirderList, interGirderList, axisInfo, 13, colOverObj)

                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffLLList, interLLList, axisInfo, 14, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffTextList, interTextList, axisInfo, 15, colOverObj)
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, diffXJBList, interXJBList, axisInfo, 16, colOverObj)


                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colDiffListForInterDG, colSolidListForDiffDG, axisInfo, 17, colOverObj)

                                '化面的时候，把所有不含零的层都处理完
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colSolidListDC, axisInfo, 18, colOverObj)

                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colDiffListForInterDC1, colSolidListForDiffDC1, axisInfo, 19, colOverObj)

                                ' Unlike the call above, the second column-cap split contributes
                                ' only its difference list, yet under the same code 19.
                                GetAreaGraphyParam(curModuleFaceAreaGraphy, curFace, isPlanarFace, colDiffListForInterDC2, axisInfo, 19, colOverObj)


                                ' An outline that nothing overlaps is skipped, so its area is not
                                ' counted in any category.
                                If colOverObj Is Nothing OrElse colOverObj.Count = 0 Then
                                    Continue For
                                End If

                                ' The outline itself enters the overlay with priority 0 and serves
                                ' as the boundary; GetZMModuleOverObj never returns pieces with a
                                ' code below 1.
                                Dim curOverObj As New BasicOverObjClass1
                                curOverObj.priority = 0
                                curOverObj.obj = curModuleFaceAreaGraphy

                                Dim reObjParam As List(Of BasicOverObjClass) = Nothing

                                GetZMModuleOverObj(curOverObj, colOverObj, reObjParam)

                                If reObjParam Is Nothing OrElse reObjParam.Count = 0 Then
                                    Continue For
                                End If

                                For Each curObj As BasicOverObjClass In reObjParam
                                    ' CalcArea is divided by 1,000,000 before summing, e.g. a
                                    ' region with CalcArea 2,500,000 adds 2.5 to its field.
                                    ' Despite the variable name, the value is an area.
                                    Dim curVolume As Double = curObj.obj.CalcArea / 1000 / 1000
                                    ' The priority code picks the field: 1 goes to interFSModule,
                                    ' 2 to interZJModule, and so on up to 19 for interZMModule.
                                    ' Any other code is dropped. The same region is added under
                                    ' two codes when GetZMModuleOverObj returns it twice.
                                    Select Case curObj.priority
                                        Case 1
                                            moduleInfo.interFSModule += curVolume
                                        Case 2
                                            moduleInfo.interZJModule += curVolume
                                        Case 3
                                            moduleInfo.interHJDModule += curVolume
                                        Case 4
                                            moduleInfo.interMtjModule += curVolume
                                        Case 5
                                            moduleInfo.interDlctModule += curVolume
                                        Case 6
                                            moduleInfo.interZDModule += curVolume
                                        Case 7
                                            moduleInfo.interPoleModule += curVolume
                                        Case 8
                                            moduleInfo.interJsjModule += curVolume
                                        Case 9
                                            moduleInfo.interJCLModule += curVolume
                                        Case 10
                                            moduleInfo.interTXJCModule += curVolume
                                        Case 11
                                            moduleInfo.interKJZModule += curVolume
                                        Case 12
                                            moduleInfo.interQZModule += curVolume
                                        Case 13
                                            moduleInfo.interGirderModule += curVolume
                                        Case 14
                                            moduleInfo.interLLModule += curVolume
                                        Case 15
                                            moduleInfo.interTQModule += curVolume
                                        Case 16
                                            moduleInfo.interXJBModule += curVolume
                                        Case 17
                                            moduleInfo.interDGModule += curVolume
                                        Case 18
                                            moduleInfo.interDcModule += curVolume
                                        Case 19
                                            moduleInfo.interZMModule += curVolume
                                    End Select

                                    ' Ids are keyed by their string form, so an element owning
                                    ' pieces on several faces is recorded once. The Contains test
                                    ' avoids the error Collection.Add raises on a duplicate key.
                                    If Not col3DCheckId.Contains(curObj.id.ToString) Then
                                        col3DCheckId.Add(curObj.id, curObj.id.ToString)
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' The elements gathered in colErrorElm by all the splits are passed on with calcItem after
        ' every face is measured, even when no area was found.
        AddErrorInfo(curEle, colErrorElm, calcItem)

        Return moduleInfo
    End Function

    ''' <summary>
    ''' Picks from colInterElem the elements that share the host's elevation band and sorts them
    ''' into two groups: those whose solids truly overlap the host go to colFilteredDiffElem, and
    ''' the rest are returned. The host band is narrowed by 50 at each end, and both bands are
    ''' rounded to Integer by CInt before IsCross compares them. For example, a host from 0 to 3000
    ''' is tested as 50 to 2950.
    ''' </summary>
    Public Function FilterZMIntersectElement(ByVal hostElem As Element, ByVal colInterElem As Collection,
                               ByRef colFilteredDiffElem As Collection) As Collection
        ' On missing or empty input the function returns Nothing and leaves colFilteredDiffElem as
        ' the caller passed it, because it is only reset below this check.
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return Nothing
        End If
        Dim colFilteredElement As New Collection

        colFilteredDiffElem = New Collection
        Dim lowHostElem As Double = 0
        Dim highHostElem As Double = 0

        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, lowHostElem, highHostElem)
        Dim boundingBoxXYZ As BoundingBoxXYZ = Nothing
        GetElementBoundingBox(m_doc, hostElem, V3D, boundingBoxXYZ)
        For Each curElem As Element In colInterElem

            Dim lowCurElem As Double = 0
            Dim highCurElem As Double = 0

            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curElem, lowCurElem, highCurElem)
            Dim curBoundingBoxXYZ As BoundingBoxXYZ = Nothing
            Dim xmin As Integer = CInt(lowHostElem + 50)
            Dim xmax As Integer = CInt(highHostElem - 50)
            Dim ymin As Integer = CInt(lowCurElem)
            Dim ymax As Integer = CInt(highCurElem)
            Dim ret As Integer = 0
            ' Only candidates for which IsCross returns True reach the solid test; the others land
            ' in neither collection.
            If IsCross(xmin, xmax, ymin, ymax, ret) Then

                curBoundingBoxXYZ = Nothing
                GetElementBoundingBox(m_doc, curElem, V3D, curBoundingBoxXYZ)
                ' The actual solid intersection decides the group. IsZMSolidIntersect also answers
                ' True when the Boolean operation throws, so such elements go to
                ' colFilteredDiffElem.
                If IsZMSolidIntersect(hostElem, curElem) Then
                    colFilteredDiffElem.Add(curElem)
                Else
                    colFilteredElement.Add(curElem)
                End If
            End If
        Next
        Return colFilteredElement
    End Function

    ''' <summary>
    ''' An element from which ExtraSolid yields no solid counts as not intersecting, whatever its
    ''' position.
    ''' </summary>
    Public Function IsZMSolidIntersect(ByVal elem1 As Element, ByVal elem2 As Element) As Boolean
        Dim hostSolid1 As Solid = CalcGeometry3D.ExtraSolid(elem1)
        Dim curSolid As Solid = CalcGeometry3D.ExtraSolid(elem2)
        If hostSolid1 Is Nothing OrElse curSolid Is Nothing Then
            Return False
        End If
        ' A failing intersection is reported as True, so an undecidable pair is treated as
        ' overlapping rather than dropped. A result solid whose volume is not above zero counts as
        ' no overlap.
        Try
            Dim rslSolid As Solid = Intersect.GetIntersectSolid1(hostSolid1, curSolid)
            If rslSolid IsNot Nothing Then
                If rslSolid.Volume > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' For every closed region formed by the outline in curOverObj and the pieces in ObjParam,
    ''' decides which pieces own it. It returns one BasicOverObjClass per owning piece, holding that
    ''' region, the piece's code and its element id. ObjParam is sorted in place, so the caller's
    ''' list is reordered.
    ''' </summary>
    Public Sub GetZMModuleOverObj(curOverObj As BasicOverObjClass1, ByVal ObjParam As List(Of BasicOverObjClass1) _
                                            , ByRef reObjParam As List(Of BasicOverObjClass))
        ' With nothing to overlay, the sub returns before reObjParam is created, leaving it as
        ' passed in; GetZMIntersectModule passes Nothing and tests for it.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If

        ObjParam.Sort(New CompareBasicOverObjClass1)
        Dim blockDataClass As New GraphicsBlockDataClass
        ' The outline and every piece are drawn with their own priority, while all hole outlines
        ' are drawn with 0; hole edges still take part in forming closed regions.
        blockDataClass.DrawObj(curOverObj.obj.areaObj, curOverObj.priority)
        If curOverObj.obj.holeObjs IsNot Nothing AndAlso curOverObj.obj.holeObjs.Length > 0 Then
            For Each curHole As GraphicsBlock In curOverObj.obj.holeObjs
                blockDataClass.DrawObj(curHole, 0)
            Next
        End If

        For Each curObj As BasicOverObjClass1 In ObjParam
            blockDataClass.DrawObj(curObj.obj.areaObj, curObj.priority)
            If curObj.obj.holeObjs IsNot Nothing AndAlso curObj.obj.holeObjs.Length > 0 Then
                For Each curHole As GraphicsBlock In curObj.obj.holeObjs
                    blockDataClass.DrawObj(curHole, 0)
                Next
            End If
        Next

        reObjParam = New List(Of BasicOverObjClass)
        Dim closeClass As New CloseClassNew
        Dim colUnionArr As Collection() = Nothing
        ' Duplicate drawn objects are removed before CloseClassNew searches the drawing for closed
        ' regions; each entry of colUnionArr is turned into one region below.
        blockDataClass.DelSameObj()
        closeClass.SetData(blockDataClass.Tkeylist, blockDataClass.BlockInfoDic)
        closeClass.GetAllClose(colUnionArr)

        ' If no closed region is found, the result is an empty list rather than Nothing.
        If colUnionArr Is Nothing Then
            Exit Sub
        End If

        For z As Integer = 0 To colUnionArr.Length - 1
            Dim reUnionBlock As UnionBlock = Nothing
            Dim curCodeId As Integer = 0

            closeClass.UnionPsToUnion(colUnionArr(z), reUnionBlock)

            ' One interior point stands for the whole region, and every inside-test below uses it,
            ' so a region is treated as entirely inside or entirely outside each outline and hole.
            Dim curIntPt As PointDouble = GraphicsMathLib.LayerObjectClass.GetUnionIntPt(reUnionBlock)

            ' Regions outside the face outline, or inside one of its holes, are not part of the
            ' face and are skipped without a result.
            If Not LayerObjectClass.IsVisible(curOverObj.obj.areaObj, curIntPt) Then
                Continue For
            End If

            Dim isInHole As Boolean = False
            If curOverObj.obj.holeObjs IsNot Nothing AndAlso curOverObj.obj.holeObjs.Length > 0 Then
                For Each curHole As GraphicsBlock In curOverObj.obj.holeObjs
                    If LayerObjectClass.IsVisible(curHole, curIntPt) Then
                        isInHole = True
                        Exit For
                    End If
                Next
            End If

            If isInHole Then
                Continue For
            End If

            ' curObjLowestPriority holds the code of the last piece that claimed this region;
            ' Integer.MaxValue means no claim yet.
            Dim curObjLowestPriority As Integer = Integer.MaxValue
            Dim curObjParam As New Object
            Dim curObjsWithOverPri As New List(Of BasicOverObjClass1)
            ' The candidate list is rebuilt from ObjParam for every region, in the order
            ' ArtObjParam gives, and the scan below depends on that order.
            ArtObjParam(ObjParam, curObjsWithOverPri)


            ' Before any claim, the first piece with a code above 1 ends the scan. After a code-1
            ' claim, further code-1 pieces are skipped and the next covering piece with a higher
            ' code is also recorded. After a claim above 1, the next piece with a code above 1
            ' ends the scan. E.g. covering pieces with codes [1 A, 1 B, 7 C, 9 D] record A and C
            ' and stop at D, while [7, 1] records nothing.
            For Each curObj As BasicOverObjClass1 In curObjsWithOverPri
                isInHole = False
                If curObj.priority >= curObjLowestPriority AndAlso curObjLowestPriority > 1 Then
                    Exit For
                ElseIf curObj.priority > 1 Then
                    If curObjLowestPriority <> 1 Then
                        Exit For
                    End If
                ElseIf curObj.priority = 1 AndAlso curObjLowestPriority = 1 Then
                    Continue For
                End If

                ' A piece claims the region only if the interior point lies inside its outline and
                ' not inside any of its holes; a piece that misses the point leaves
                ' curObjLowestPriority unchanged.
                If Not (LayerObjectClass.IsVisible(curObj.obj.areaObj, curIntPt)) Then
                    Continue For
                End If


                If curObj.obj.holeObjs IsNot Nothing AndAlso curObj.obj.holeObjs.Length > 0 Then
                    For Each curHole As GraphicsBlock In curObj.obj.holeObjs
                        If LayerObjectClass.IsVisible(curHole, curIntPt) Then
                            isInHole = True
                            Exit For
                        End If
                    Next
                End If

                If Not isInHole Then
                    curCodeId = curObj.id
                    curObjLowestPriority = curObj.priority
                    ' A covering piece with a code below 1 still updates curObjLowestPriority but
                    ' is never returned. Every entry returned for this region shares the same
                    ' reUnionBlock instance, so the caller counts that region's area once per
                    ' entry.
                    If curObj.priority < Integer.MaxValue AndAlso curObj.priority >= 1 Then
                        Dim curCptObj As New BasicOverObjClass
                        curCptObj.obj = reUnionBlock
                        curCptObj.priority = curObjLowestPriority
                        curCptObj.id = curCodeId
                        reObjParam.Add(curCptObj)
                    End If
                End If
            Next
        Next
    End Sub
End Class
