' Measures how much of each face of a foundation solid is covered by surrounding elements, and
' totals the covered area per element category in one VolumeModuleInfo. The solid is first
' intersected with sixteen element collections from the TXJCInterElem, which feed fifteen totals.
' Each planar face is turned into 2D graphics in a face-local axis system and overlaid with those
' intersection and difference solids. The overlay splits the face into pieces tagged by category
' number. Non-planar faces are instead measured directly against intersection solids, which are
' computed once. Ids of contributing elements go into the caller's col3DCheckId, and sample points
' from irregular faces are reported at the end under calcItem.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Structure

Imports CptLib
Imports CommonLib.CommonClass
Imports SqlDB.SqlControler
Imports SqlDB.SqlClass
Imports SqlDbOperating
Imports ElevationLib.MTJClass
Imports ElevationLib.ZCClass
Imports ElevationLib.QTGJClass
Imports ElevationLib.QBClass
Imports ElevationLib.DKClass
Imports ElevationLib.MDClass
Imports ElevationLib.LTClass
Imports ElevationLib.FMClass
Imports ElevationLib.WMClass
Imports ElevationLib.SDWClass
Imports ElevationLib.CGBowClass
Imports ElevationLib.CGPowClass
Imports CPTCalc.DoorEWCollidedClass

Imports CPTCalc.MTJClass
Imports CPTCalc.ZCClass
Imports CPTCalc.QTGJClass
Imports CPTCalc.QBClass
Imports CPTCalc.DKClass
Imports CPTCalc.MDClass
Imports CPTCalc.LTClass
Imports CPTCalc.FMClass
Imports CPTCalc.CGClass
Imports CPTCalc.CGBowClass
Imports CPTCalc.CGPowClass

Partial Public Class TTJClass
    Inherits BasicClass


#Region "填土模块"

#Region "灰土"

#Region "独立、条形基础土方体积"
    ''' <summary>
    ''' 计算独立、条形基础各面上被相交构件覆盖的面积
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetIndependentFoundationCoverArea(ByVal curSolid As Solid, ByVal curFaceArr As FaceArray,
                                            ByVal txjcInterElem As TXJCInterElem, ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo

        ' The result is created before any check, so each early exit below returns an all-zero
        ' VolumeModuleInfo rather than Nothing.
        GetIndependentFoundationCoverArea = New VolumeModuleInfo
        If curSolid Is Nothing Then Exit Function
        ' An empty face array would give zero totals anyway; exiting here skips all the
        ' intersection passes below.
        If curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then Exit Function
        If txjcInterElem Is Nothing Then Exit Function

        Dim hitemSolid As Solid = curSolid
        ' This one collection is shared by every GetInterAndDiffSolid and GetInterSolid call in
        ' the method, and it is reported once by AddErrorInfo after all faces are done.
        Dim colErrFacePt As New Collection '在求交柱子出现异形面时，用来记录涉及的面上的几个采样点，将这些点投影到面上
        Dim colInterMtj As Collection = Nothing
        ' colInterMtj starts as Nothing and receives the union of colInterMtj and
        ' colInterSlabEdge, so slab-edge elements are intersected together with them and totalled
        ' under category 2, interMtjModule.
        AddTwoCollection(txjcInterElem.colInterMtj, txjcInterElem.colInterSlabEdge, colInterMtj)

#Region "求交"
        ' Each pair of lists receives, for one element collection, the solids where the foundation
        ' meets those elements and the remaining difference solids. The pairs are computed once
        ' and reused for every planar face.
        Dim colInterZJ_HTJ As List(Of SolidInfo), colDiffZJ_HTJ As List(Of SolidInfo)
        colInterZJ_HTJ = New List(Of SolidInfo) : colDiffZJ_HTJ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterZJ, colInterZJ_HTJ, colDiffZJ_HTJ, colErrFacePt, False)
        Dim colInterMtjZJ_HTJmodule As List(Of SolidInfo), colDiffMTJZJ_HTJmodule As List(Of SolidInfo)
        colInterMtjZJ_HTJmodule = New List(Of SolidInfo) : colDiffMTJZJ_HTJmodule = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, colInterMtj, colInterMtjZJ_HTJmodule, colDiffMTJZJ_HTJmodule, colErrFacePt, False)
        Dim colInterDLJC_HTJ As List(Of SolidInfo), colDiffDLJC_HTJ As List(Of SolidInfo)
        colInterDLJC_HTJ = New List(Of SolidInfo) : colDiffDLJC_HTJ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterDLJC, colInterDLJC_HTJ, colDiffDLJC_HTJ, colErrFacePt, False)
        Dim colInterZD_HTJ As List(Of SolidInfo), colDiffZD_HTJ As List(Of SolidInfo)
        colInterZD_HTJ = New List(Of SolidInfo) : colDiffZD_HTJ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterZD, colInterZD_HTJ, colDiffZD_HTJ, colErrFacePt, False)
        Dim colInterJSJ_HTJ As List(Of SolidInfo), colDiffJSJ_HTJ As List(Of SolidInfo)
        colInterJSJ_HTJ = New List(Of SolidInfo) : colDiffJSJ_HTJ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterJSJ, colInterJSJ_HTJ, colDiffJSJ_HTJ, colErrFacePt, False)

        Dim colInterJCL_HTJ As List(Of SolidInfo), colDiffJCL_HTJ As List(Of SolidInfo)
        colInterJCL_HTJ = New List(Of SolidInfo) : colDiffJCL_HTJ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterJCL, colInterJCL_HTJ, colDiffJCL_HTJ, colErrFacePt, False)

        ' TXJC1 and TXJC2 are intersected separately here but later tagged with the same category
        ' number 7.
        Dim colInterTXJC1 As List(Of SolidInfo), colDiffTXJC1 As List(Of SolidInfo)
        colInterTXJC1 = New List(Of SolidInfo) : colDiffTXJC1 = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterTXJC1, colInterTXJC1, colDiffTXJC1, colErrFacePt, False)
        Dim colInterTXJC2 As List(Of SolidInfo), colDiffTXJC2 As List(Of SolidInfo)
        colInterTXJC2 = New List(Of SolidInfo) : colDiffTXJC2 = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterTXJC2, colInterTXJC2, colDiffTXJC2, colErrFacePt, False)

        Dim colInterKJZ As List(Of SolidInfo), colDiffKJZ As List(Of SolidInfo)
        colInterKJZ = New List(Of SolidInfo) : colDiffKJZ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterKJZ, colInterKJZ, colDiffKJZ, colErrFacePt, False)

        Dim colInterQZ As List(Of SolidInfo), colDiffQZ As List(Of SolidInfo)
        colInterQZ = New List(Of SolidInfo) : colDiffQZ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterQZ, colInterQZ, colDiffQZ, colErrFacePt, False)

        Dim colInterGirder As List(Of SolidInfo), colDiffGirder As List(Of SolidInfo)
        colInterGirder = New List(Of SolidInfo) : colDiffGirder = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterGirder, colInterGirder, colDiffGirder, colErrFacePt, False)


        Dim colInterLL As List(Of SolidInfo), colDiffLL As List(Of SolidInfo)
        colInterLL = New List(Of SolidInfo) : colDiffLL = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterLL, colInterLL, colDiffLL, colErrFacePt, False)

        Dim colInterTQ As List(Of SolidInfo), colDiffTQ As List(Of SolidInfo)
        colInterTQ = New List(Of SolidInfo) : colDiffTQ = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterTQ, colInterTQ, colDiffTQ, colErrFacePt, False)

        Dim colInterXJB As List(Of SolidInfo), colDiffXJB As List(Of SolidInfo)
        colInterXJB = New List(Of SolidInfo) : colDiffXJB = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterXJB, colInterXJB, colDiffXJB, colErrFacePt, False)

        Dim colInterDc As List(Of SolidInfo), colDiffDc As List(Of SolidInfo)
        colInterDc = New List(Of SolidInfo) : colDiffDc = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterDC, colInterDc, colDiffDc, colErrFacePt, False)

        Dim colInterZM As List(Of SolidInfo), colDiffZM As List(Of SolidInfo)
        colInterZM = New List(Of SolidInfo) : colDiffZM = New List(Of SolidInfo)
        GetInterAndDiffSolid(hitemSolid, txjcInterElem.colInterZM, colInterZM, colDiffZM, colErrFacePt, False)
#End Region

        ' These out-values are filled by GetRelativeCoordinate for each face. xRef and yRef are
        ' never changed in this method, so every face's axis info gets 0 for both.
        Dim retGetPt1 As Line = Nothing, retGetPt2 As Line = Nothing, retGetPt3 As XYZ = Nothing
        Dim retGetPt4 As XYZ = Nothing, retGetPt5 As XYZ = Nothing, xRef As Double = 0, yRef As Double = 0
        Dim axisType As String = ""
        ' One object is overwritten for every planar face, so it only ever describes the face
        ' currently being processed.
        Dim curAxisInfo As New MTJClass.AxisInformation


        Dim colZJCol As Collection = New Collection

        ' These lists are used only by the non-planar branch and stay empty until the first
        ' non-planar face is met.
        Dim calcColZJCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterMtjCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterDLJCCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterZDCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterJSJCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterJCLCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterTXJC1Col As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterTXJC2Col As List(Of SolidInfo) = New List(Of SolidInfo)

        Dim calcColInterKJZCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterQZCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterGirderCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterLLCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterTQCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterXJBCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterDcCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterZMCol As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim calcColInterFGSWTQCol As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Makes the non-planar intersections lazy: they are computed on the first non-planar face
        ' and reused afterwards, since they depend on the solid and the element collections, not
        ' on the face.
        Dim bGetAllInter As Boolean = True
        For Each curFace As Face In curFaceArr '需不需要剖切面
            If TypeOf curFace Is PlanarFace Then '如果是平面，进行剖切
                Dim bCutHalf As Boolean = False
                ' The normal is sampled only at the UV centre (0.5, 0.5). A face counts as
                ' horizontal when its Z is within PRECISION of +1 or -1. For example, a bottom
                ' face with normal (0,0,-1) gives |-1+1| = 0, so bCutHalf is True. A side face
                ' with normal (1,0,0) gives 1 for both tests, so it stays False.
                If System.Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1.0) < PRECISION OrElse
                       System.Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1.0) < PRECISION Then
                    bCutHalf = True
                End If
                ' When no local axis system can be built for a planar face, that face contributes
                ' nothing and no error point is recorded for it.
                If GetRelativeCoordinate(curFace,
                                         retGetPt1, retGetPt2, retGetPt3, retGetPt4, retGetPt5, axisType) Then
                    curAxisInfo.axisX = retGetPt1 : curAxisInfo.axisY = retGetPt2 : curAxisInfo.originPt = retGetPt3
                    curAxisInfo.vectorX = retGetPt4 : curAxisInfo.vectorY = retGetPt5
                    curAxisInfo.yRef = yRef : curAxisInfo.xRef = xRef
                    curAxisInfo.xyzRef = axisType
                    Dim retGraphyArr() As GraphicsWithHole = Nothing
                    ' Horizontal faces are converted without axis info, while other planar faces
                    ' are mapped into the curAxisInfo frame. The same flag is passed to every
                    ' GetAreaGraphyParam call so the overlay uses the matching projection.
                    If bCutHalf Then
                        Call TransformFaceToAreaGraphy(curFace, retGraphyArr)
                    Else
                        Call TransformFaceToAreaGraphy(curFace, curAxisInfo, retGraphyArr)
                    End If

                    ' One face may yield several outlines with holes; each is overlaid and grouped
                    ' on its own, so its covered area is added separately.
                    If Not retGraphyArr Is Nothing Then
                        For Each curGraphy As GraphicsWithHole In retGraphyArr
                            ' overArea starts as Nothing for each graphic and is passed ByRef to
                            ' every call below. The calls accumulate covered pieces tagged with
                            ' their number argument, which the Select Case later maps to a result
                            ' field.
                            Dim overArea As List(Of BasicOverObjClass1) = Nothing
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffZJ_HTJ, colInterZJ_HTJ, curAxisInfo, 1, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffMTJZJ_HTJmodule, colInterMtjZJ_HTJmodule, curAxisInfo, 2, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffDLJC_HTJ, colInterDLJC_HTJ, curAxisInfo, 3, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffZD_HTJ, colInterZD_HTJ, curAxisInfo, 4, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffJSJ_HTJ, colInterJSJ_HTJ, curAxisInfo, 5, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffJCL_HTJ, colInterJCL_HTJ, curAxisInfo, 6, overArea)

                            ' TXJC1 and TXJC2 both use tag 7, so both add into interTXJCModule.
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffTXJC1, colInterTXJC1, curAxisInfo, 7, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffTXJC2,
                                                    curAxisInfo, 7, overArea)


                            ' From here on, calls pass only the difference list and no
                            ' intersection list.
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffKJZ, curAxisInfo, 8, overArea)
                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffQZ, curAxisInfo, 9, overArea)

                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffGirder, curAxisInfo, 10, overArea)

                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffLL, curAxisInfo, 11, overArea)

                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffTQ, curAxisInfo, 12, overArea)


                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffXJB, curAxisInfo, 13, overArea)

                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffDc, curAxisInfo, 14, overArea)

                            Call GetAreaGraphyParam(curGraphy, curFace, bCutHalf, colDiffZM, curAxisInfo, 15, overArea)

                            ' A graphic that no category touched is skipped before any grouping
                            ' work.
                            If overArea Is Nothing OrElse overArea.Count = 0 Then Continue For
                            ' The face graphic itself becomes the base object with priority 0,
                            ' below the category tags 1 to 15.
                            Dim curArea As BasicOverObjClass1 = New BasicOverObjClass1
                            curArea.priority = 0
                            curArea.obj = curGraphy
                            '根据id分组，将属于同一个端点构成的图形进行扣减
                            Dim idGraphies As List(Of BasicOverObjClass) = Nothing
                            ' GetModuleOverObj resolves the tagged pieces against the base graphic
                            ' into idGraphies. In each entry, priority carries the category number
                            ' and id carries the element id used below.
                            Call GetModuleOverObj(curArea, overArea, idGraphies)
                            If Not idGraphies Is Nothing AndAlso idGraphies.Count <> 0 Then
                                For Each idGroup As BasicOverObjClass In idGraphies
                                    ' CalcArea is scaled down by 1000 twice; for example, a
                                    ' CalcArea of 2,500,000 adds 2.5 to the chosen total.
                                    Dim subArea As Double = idGroup.obj.CalcArea / 1000 / 1000
                                    Dim id As Integer = idGroup.priority
                                    ' A priority outside 1 to 15 matches no case and adds nothing,
                                    ' but its id is still recorded in col3DCheckId below.
                                    Select Case id
                                        Case 1
                                            GetIndependentFoundationCoverArea.interZJModule += subArea
                                        Case 2
                                            GetIndependentFoundationCoverArea.interMtjModule += subArea
                                        Case 3
                                            GetIndependentFoundationCoverArea.interDlctModule += subArea
                                        Case 4
                                            GetIndependentFoundationCoverArea.interZDModule += subArea
                                        Case 5
                                            GetIndependentFoundationCoverArea.interJsjModule += subArea
                                        Case 6
                                            GetIndependentFoundationCoverArea.interJCLModule += subArea

                                        Case 7
                                            GetIndependentFoundationCoverArea.interTXJCModule += subArea

                                        Case 8
                                            GetIndependentFoundationCoverArea.interKJZModule += subArea

                                        Case 9
                                            GetIndependentFoundationCoverArea.interQZModule += subArea
                                        Case 10
                                            GetIndependentFoundationCoverArea.interGirderModule += subArea

                                        Case 11
                                            GetIndependentFoundationCoverArea.interLLModule += subArea

                                        Case 12
                                            GetIndependentFoundationCoverArea.interTQModule += subArea

                                        Case 13
                                            GetIndependentFoundationCoverArea.interXJBModule += subArea

                                        Case 14
                                            GetIndependentFoundationCoverArea.interDcModule += subArea
                                        Case 15
                                            GetIndependentFoundationCoverArea.interZMModule += subArea
                                    End Select
                                    ' Keyed by the id string, so an element covering several faces
                                    ' or graphics is recorded once. Collection.Add with an
                                    ' existing key raises an error, which is why the Contains
                                    ' check comes first.
                                    If col3DCheckId.Contains(idGroup.id.ToString) = False Then
                                        col3DCheckId.Add(idGroup.id, idGroup.id.ToString)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Else
                ' Non-planar faces cannot be turned into 2D graphics, so coverage is taken from
                ' the intersection solids alone, with no difference solids or grouping.
                If bGetAllInter Then
                    ' Each list here is totalled into the field matching the collection it was
                    ' built from. Variable names sit one place off from those sources:
                    ' calcColZJCol holds colInterMtj results and feeds interMtjModule, and
                    ' calcColInterFGSWTQCol holds colInterZJ results and feeds interZJModule.
                    calcColInterFGSWTQCol = GetInterSolid(txjcInterElem.colInterZJ, hitemSolid, colErrFacePt, False)
                    calcColZJCol = GetInterSolid(colInterMtj, hitemSolid, colErrFacePt, False)
                    calcColInterMtjCol = GetInterSolid(txjcInterElem.colInterDLJC, hitemSolid, colErrFacePt, False)
                    calcColInterDLJCCol = GetInterSolid(txjcInterElem.colInterZD, hitemSolid, colErrFacePt, False)
                    calcColInterZDCol = GetInterSolid(txjcInterElem.colInterJSJ, hitemSolid, colErrFacePt, False)


                    calcColInterJSJCol = GetInterSolid(txjcInterElem.colInterJCL, hitemSolid, colErrFacePt, False)
                    calcColInterJCLCol = GetInterSolid(txjcInterElem.colInterTXJC1, hitemSolid, colErrFacePt, False)

                    calcColInterTXJC1Col = GetInterSolid(txjcInterElem.colInterTXJC2, hitemSolid, colErrFacePt, False)
                    calcColInterTXJC2Col = GetInterSolid(txjcInterElem.colInterKJZ, hitemSolid, colErrFacePt, False)
                    calcColInterKJZCol = GetInterSolid(txjcInterElem.colInterQZ, hitemSolid, colErrFacePt, False)

                    calcColInterQZCol = GetInterSolid(txjcInterElem.colInterGirder, hitemSolid, colErrFacePt, False)
                    calcColInterGirderCol = GetInterSolid(txjcInterElem.colInterLL, hitemSolid, colErrFacePt, False)
                    calcColInterLLCol = GetInterSolid(txjcInterElem.colInterTQ, hitemSolid, colErrFacePt, False)
                    calcColInterTQCol = GetInterSolid(txjcInterElem.colInterXJB, hitemSolid, colErrFacePt, False)
                    calcColInterDcCol = GetInterSolid(txjcInterElem.colInterDC, hitemSolid, colErrFacePt, False)
                    calcColInterZMCol = GetInterSolid(txjcInterElem.colInterZM, hitemSolid, colErrFacePt, False)
                    bGetAllInter = False
                End If
                ' GetNeedSubArea measures one intersection list against the current face. Because
                ' this runs for every non-planar face, the same intersection solids are measured
                ' against each such face in turn.
                GetIndependentFoundationCoverArea.interZJModule += GetNeedSubArea(curFace, calcColInterFGSWTQCol, True)
                GetIndependentFoundationCoverArea.interMtjModule += GetNeedSubArea(curFace, calcColZJCol, True)
                GetIndependentFoundationCoverArea.interDlctModule += GetNeedSubArea(curFace, calcColInterMtjCol, True)
                GetIndependentFoundationCoverArea.interZDModule += GetNeedSubArea(curFace, calcColInterDLJCCol, True)
                GetIndependentFoundationCoverArea.interJsjModule += GetNeedSubArea(curFace, calcColInterZDCol, True)
                GetIndependentFoundationCoverArea.interJCLModule += GetNeedSubArea(curFace, calcColInterJSJCol, True)
                ' The TXJC1 and TXJC2 sums both land in interTXJCModule, matching tag 7 in the
                ' planar branch.
                GetIndependentFoundationCoverArea.interTXJCModule += GetNeedSubArea(curFace, calcColInterJCLCol, True)
                GetIndependentFoundationCoverArea.interTXJCModule += GetNeedSubArea(curFace, calcColInterTXJC1Col, True)
                GetIndependentFoundationCoverArea.interKJZModule += GetNeedSubArea(curFace, calcColInterTXJC2Col, True)
                GetIndependentFoundationCoverArea.interQZModule += GetNeedSubArea(curFace, calcColInterKJZCol, True)
                GetIndependentFoundationCoverArea.interGirderModule += GetNeedSubArea(curFace, calcColInterQZCol, True)
                GetIndependentFoundationCoverArea.interLLModule += GetNeedSubArea(curFace, calcColInterGirderCol, True)
                GetIndependentFoundationCoverArea.interTQModule += GetNeedSubArea(curFace, calcColInterLLCol, True)
                GetIndependentFoundationCoverArea.interXJBModule += GetNeedSubArea(curFace, calcColInterTQCol, True)
                GetIndependentFoundationCoverArea.interDcModule += GetNeedSubArea(curFace, calcColInterDcCol, True)
                GetIndependentFoundationCoverArea.interZMModule += GetNeedSubArea(curFace, calcColInterZMCol, True)

            End If
        Next
        ' Points gathered by all intersection calls are reported once, against curEle and under
        ' calcItem. This runs even when nothing was covered, but not after the early exits at the
        ' top.
        AddErrorInfo(curEle, colErrFacePt, calcItem)
    End Function
#End Region

#End Region

#End Region


End Class
