' Measures how much of a foundation solid's surface is covered by neighbouring elements and sorts
' the covered area into seventeen numbered tags, each with its own total. First, every neighbour
' collection in jclInterElem is intersected with the solid, which gives lists of intersecting and
' differing solids for each tag. Then each face is processed. A planar face is projected to 2D
' regions, overlaps are gathered by GetAreaGraphyParam and resolved by GetModuleOverObj, and the
' resulting areas are added by tag. A non-planar face is measured directly with GetNeedSubArea.
' One ID collection is shared by every intersection call and is passed to AddErrorInfo at the end,
' so the intersection step must run before the face loop.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports ErrorHanding
Imports GraphicsMathLib
Imports LockClass
Imports MathLib
Imports RevitGeometryLib

Partial Public Class JCLClass
    Inherits BasicClass

#Region "500-体积模数分解表"


    ''' <summary>
    ''' Returns the covered-area totals over all faces. bottomFaceModuleInfo collects only planar
    ''' faces whose normal is vertical, meaning horizontal faces, top or bottom alike. zmBrushInfo
    ''' collects every other planar face and all non-planar faces. The two check collections are not
    ''' reset here, so IDs accumulate across calls; they are only touched when a planar face yields
    ''' results, and they must not be Nothing at that point.
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea2(JCL As Element, curSolid As Solid, curFaceArr As FaceArray, jclInterElem As JCLInterElem, ByRef bottomFaceModuleInfo As VolumeModuleInfo, ByRef zmBrushInfo As VolumeModuleInfo, ByRef col3DCheckIdSide As Collection, ByRef col3DCheckIdBottom As Collection, calcItem As String) As VolumeModuleInfo
        Dim columnVolume As New VolumeModuleInfo
        ' Both ByRef outputs are replaced rather than added to, so any totals the caller had are
        ' discarded. On an early return they come back as fresh, empty records.
        bottomFaceModuleInfo = New VolumeModuleInfo
        zmBrushInfo = New VolumeModuleInfo
        ' A missing solid, a missing face array or an empty face array gives three empty records.
        ' The check collections and colInterElemID are left unused in that case, and AddErrorInfo
        ' is not called.
        If curSolid Is Nothing Then Return columnVolume
        If curFaceArr Is Nothing Then Return columnVolume
        If curFaceArr.Size = 0 Then Return columnVolume


        ' curDc holds the subset of colInterDC kept by FilterDc for this element. It is used as
        ' the source for tag 16 in place of the raw collection.
        Dim curDc As Collection = Nothing '扣除标高 调整标准层不扣
        FilterDc(JCL, jclInterElem.colInterDC, curDc)

        ' The same solid is used for every intersection below, so all SolidInfo lists are measured
        ' against one geometry.
        Dim curSolidElem = curSolid
        '记录被遮挡的实体
        Dim colInterElemID As Collection = New Collection
        '相交遮挡-相邻基础
        Dim colInterAdjFoundation As New Collection
        '相交遮挡-底部其他
        Dim colInterBottom As Collection = Nothing
        '相交遮挡-顶板及相关转换层
        AddTwoCollection(jclInterElem.colInterMtj, jclInterElem.colInterSlabEdge, colInterBottom)

        ' Each neighbour category gets an inter list and a diff list from the solid.
        ' colInterElemID is passed to every call, so it collects IDs from all categories before
        ' the final error report.
        Dim solidInfoHJDList As New List(Of SolidInfo), solidInterHJDList As New List(Of SolidInfo), solidDiffHJDList As New List(Of SolidInfo)
        GetInterSolidHJD(curSolidElem, jclInterElem.colInterDBHJD, solidInterHJDList, solidDiffHJDList, colInterElemID, False)

        ' Tags 1, 2, 4, 5, 6 and 7 (ZJ, HJD, DLJC, ZD, JSJ, Pole) are built only with
        ' GetInterSolid. Their inter/diff pair is used on every planar face, horizontal or not.
        Dim solidInfoZJList As New List(Of SolidInfo), solidInterZJList As New List(Of SolidInfo), solidDiffZJList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterZJ, solidInterZJList, solidDiffZJList, colInterElemID, False)

        ' The KJZ, QZ, Girder, LL, TQ, XJB, TXJC, DC and ZM categories are each intersected twice.
        ' GetInterAndDiffSolid fills the side lists, of which only the side-diff list is read, for
        ' non-horizontal faces. GetInterSolid fills the pair used for horizontal faces.
        Dim solidInfoKJZList As New List(Of SolidInfo), solidSideInterKJZList As New List(Of SolidInfo), solidSideDiffKJZList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterKJZ, solidSideInterKJZList, solidSideDiffKJZList, colInterElemID, False)
        ' This second pair is what tag 10 uses on horizontal faces. Removing the call would leave
        ' horizontal faces with empty lists for this category.
        Dim solidInterKJZList As New List(Of SolidInfo), solidDiffKJZList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterKJZ, solidInterKJZList, solidDiffKJZList, colInterElemID, False)

        Dim solidInfoQZList As New List(Of SolidInfo), solidSideInterQZList As New List(Of SolidInfo), solidSideDiffQZList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterQZ, solidSideInterQZList, solidSideDiffQZList, colInterElemID, False)
        Dim solidInterQZList As New List(Of SolidInfo), solidDiffQZList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterQZ, solidInterQZList, solidDiffQZList, colInterElemID, False)

        Dim solidInfoGirderList As New List(Of SolidInfo), solidSideInterGirderList As New List(Of SolidInfo), solidSideDiffGirderList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterGirder, solidSideInterGirderList, solidSideDiffGirderList, colInterElemID, False)
        Dim solidInterGirderList As New List(Of SolidInfo), solidDiffGirderList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterGirder, solidInterGirderList, solidDiffGirderList, colInterElemID, False)

        Dim solidInfoLLList As New List(Of SolidInfo), solidSideInterLLList As New List(Of SolidInfo), solidSideDiffLLList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterLL, solidSideInterLLList, solidSideDiffLLList, colInterElemID, False)
        Dim solidInterLLList As New List(Of SolidInfo), solidDiffLLList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterLL, solidInterLLList, solidDiffLLList, colInterElemID, False)

        Dim solidInfoTQList As New List(Of SolidInfo), solidSideInterTQList As New List(Of SolidInfo), solidSideDiffTQList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterTQ, solidSideInterTQList, solidSideDiffTQList, colInterElemID, False)
        Dim solidInterTQList As New List(Of SolidInfo), solidDiffTQList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterTQ, solidInterTQList, solidDiffTQList, colInterElemID, False)

        Dim solidInfoXJBList As New List(Of SolidInfo), solidSideInterXJBList As New List(Of SolidInfo), solidSideDiffXJBList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterXJB, solidSideInterXJBList, solidSideDiffXJBList, colInterElemID, False)
        Dim solidInterXJBList As New List(Of SolidInfo), solidDiffXJBList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterXJB, solidInterXJBList, solidDiffXJBList, colInterElemID, False)

        ' solidInfoMtjList and the other solidInfo lists stay empty unless a non-planar face is
        ' met. They are then filled once by the isFirst block further down.
        Dim solidInfoMtjList As New List(Of SolidInfo), solidInterMtjList As New List(Of SolidInfo), solidDiffMtjList As New List(Of SolidInfo)
        ' The bottom collection merges the top-slab and slab-edge elements, so both are
        ' measured under tag 3 and summed into interMtjModule, on planar and non-planar faces.
        GetInterSolid(curSolidElem, colInterBottom, solidInterMtjList, solidDiffMtjList, colInterElemID, False)

        ' The DLJC results feed tag 4, which lands in the interDlctModule field rather than a
        ' field named after the collection.
        Dim solidInfoDLJCList As New List(Of SolidInfo), solidInterDLJCList As New List(Of SolidInfo), solidDiffDLJCList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterDLJC, solidInterDLJCList, solidDiffDLJCList, colInterElemID, False)

        Dim solidInfoZDList As New List(Of SolidInfo), solidInterZDList As New List(Of SolidInfo), solidDiffZDList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterZD, solidInterZDList, solidDiffZDList, colInterElemID, False)

        Dim solidInfoJSJList As New List(Of SolidInfo), solidInterJSJList As New List(Of SolidInfo), solidDiffJSJList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterJSJ, solidInterJSJList, solidDiffJSJList, colInterElemID, False)

        Dim solidInfoPoleList As New List(Of SolidInfo), solidInterPoleList As New List(Of SolidInfo), solidDiffPoleList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterPole, solidInterPoleList, solidDiffPoleList, colInterElemID, False)

        ' colInterJCL1 supplies tag 8 on non-horizontal planar faces only. Horizontal faces take
        ' tag 8 from colBottomCrossJcl instead.
        Dim solidInfoJCLList As New List(Of SolidInfo), solidInterJCLList As New List(Of SolidInfo), solidDiffJCLList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterJCL1, solidInterJCLList, solidDiffJCLList, colInterElemID, False)

        ' colInterJCL2 contributes to tag 8 only through its side-diff list on non-horizontal
        ' faces. Its side-inter list is produced but not read.
        Dim solidInfoJCL2List As New List(Of SolidInfo), solidSideInterJCL2List As New List(Of SolidInfo), solidSideDiffJCL2List As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterJCL2, solidSideInterJCL2List, solidSideDiffJCL2List, colInterElemID, False)
        ' The colBottomCrossJcl pair is consulted only for horizontal faces. It is the tag 8
        ' source there in place of the JCL1 and JCL2 lists.
        Dim solidInterBottomCrossJclList As New List(Of SolidInfo), solidDiffBottomCrossJclList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colBottomCrossJcl, solidInterBottomCrossJclList, solidDiffBottomCrossJclList, colInterElemID, False)

        Dim solidInfoTxjcList As New List(Of SolidInfo), solidSideInterTxjcList As New List(Of SolidInfo), solidSideDiffTxjcList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterTXJC, solidSideInterTxjcList, solidSideDiffTxjcList, colInterElemID, False)
        Dim solidInterTxjcList As New List(Of SolidInfo), solidDiffTxjcList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterTXJC, solidInterTxjcList, solidDiffTxjcList, colInterElemID, False)

        ' Both DC passes use the filtered curDc, so any element FilterDc drops is never counted
        ' under tag 16.
        Dim solidInfoDCList As New List(Of SolidInfo), solidSideInterDCList As New List(Of SolidInfo), solidSideDiffDCList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, curDc, solidSideInterDCList, solidSideDiffDCList, colInterElemID, False)
        Dim solidInterDCList As New List(Of SolidInfo), solidDiffDCList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, curDc, solidInterDCList, solidDiffDCList, colInterElemID, False)

        ' The ZM category (tag 17) follows the same two-pass pattern as KJZ. Horizontal faces use
        ' the inter/diff pair, and other faces use the side-diff list.
        Dim solidInfoZMList As New List(Of SolidInfo), solidSideInterZMList As New List(Of SolidInfo), solidSideDiffZMList As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolidElem, jclInterElem.colInterZM, solidSideInterZMList, solidSideDiffZMList, colInterElemID, False)
        Dim solidInterZMList As New List(Of SolidInfo), solidDiffZMList As New List(Of SolidInfo)
        GetInterSolid(curSolidElem, jclInterElem.colInterZM, solidInterZMList, solidDiffZMList, colInterElemID, False)

        '记录顶部扣减遮挡的线
        Dim lstTopLine As Line = Nothing
        '记录左侧面扣减遮挡的线
        Dim lstLeftLine As Line = Nothing
        ' These three points and the two lines above receive the local frame of the current face
        ' from GetRelativeCoordinate. They are then copied into classAxisInfo.
        Dim zeroPt As XYZ = Nothing
        Dim zeroPtLeft As XYZ = Nothing
        Dim zeroPtFront As XYZ = Nothing

        ' xRef and yRef stay 0 for every face, so the frame offsets stored in classAxisInfo are
        ' always zero here.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' The shared coordinate reference is read once and reused for every face's frame.
        Dim xyzRef As String = PubClass.BaseClass.xyzRef
        Dim classAxisInfo As New MTJClass.AxisInformation
        ' isFirst makes the non-planar intersection lists get built at most once per call, on the
        ' first non-planar face. Later non-planar faces reuse them.
        Dim isFirst As Boolean = True
        ' Faces are processed in array order. Horizontal and non-horizontal planar faces share the
        ' loop, but each writes to a different output record.
        For Each curFace As Face In curFaceArr
            If TypeOf curFace Is PlanarFace Then
                Dim isFrontFace As Boolean = False
                ' The normal is sampled at the middle of the face's UV range. A Z component within
                ' PRECISION of +1 or -1 marks a horizontal face. For example, a normal of (0, 0,
                ' -1) gives a difference of 0 against -1, so the face is flagged; a wall normal of
                ' (1, 0, 0) differs by 1 and is not.
                If Math.Abs((curFace.ComputeNormal(New UV(0.5, 0.5))).Z - 1) < PRECISION OrElse Math.Abs((curFace.ComputeNormal(New UV(0.5, 0.5))).Z + 1) < PRECISION Then
                    isFrontFace = True
                End If
                ' When no frame can be built for the face, the whole face is skipped and adds
                ' nothing to any total. The same classAxisInfo object is overwritten for each face
                ' that succeeds.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, lstTopLine, lstLeftLine, zeroPt, zeroPtLeft, zeroPtFront, xyzRef) Then
                    With classAxisInfo
                        .axisX = lstTopLine
                        .axisY = lstLeftLine
                        .originPt = zeroPt
                        .vectorX = zeroPtLeft
                        .vectorY = zeroPtFront
                        .yRef = yRef
                        .xRef = xRef
                        .xyzRef = xyzRef
                    End With

                    ' One face can yield several regions with holes, and each region is handled
                    ' separately below.
                    Dim resultGraphyArr As GraphicsWithHole() = Nothing
                    ' Horizontal faces are projected without the computed frame. All other planar
                    ' faces are projected through classAxisInfo, so their regions lie in the
                    ' face's own axes.
                    If isFrontFace Then
                        CalcTransform.TransformFaceToAreaGraphy(curFace, resultGraphyArr)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, classAxisInfo, resultGraphyArr)
                    End If
                    ' If the projection produced nothing, the face contributes no area and no IDs.
                    If resultGraphyArr Is Nothing Then Continue For
                    For Each resultGraphy In resultGraphyArr
                        '获取该 对面的重叠面
                        Dim overObjModule As List(Of BasicOverObjClass1) = Nothing

                        ' The same overObjModule list is passed to every call, so it collects
                        ' overlaps from all tags for this region. The integer is the tag that
                        ' later selects which total the area is added to.
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffZJList, solidInterZJList, classAxisInfo, 1, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffHJDList, solidInterHJDList, classAxisInfo, 2, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffMtjList, solidInterMtjList, classAxisInfo, 3, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffDLJCList, solidInterDLJCList, classAxisInfo, 4, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffZDList, solidInterZDList, classAxisInfo, 5, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffJSJList, solidInterJSJList, classAxisInfo, 6, overObjModule)
                        GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffPoleList, solidInterPoleList, classAxisInfo, 7, overObjModule)
                        ' Tags 1 to 7 are looked up on every planar face. Tags 8 to 17 come from
                        ' the inter/diff pairs on horizontal faces, and mostly from the side-diff
                        ' lists on the other faces.
                        If isFrontFace Then
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffBottomCrossJclList, solidInterBottomCrossJclList, classAxisInfo, 8, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffTxjcList, solidInterTxjcList, classAxisInfo, 9, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffKJZList, solidInterKJZList, classAxisInfo, 10, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffQZList, solidInterQZList, classAxisInfo, 11, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffGirderList, solidInterGirderList, classAxisInfo, 12, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffLLList, solidInterLLList, classAxisInfo, 13, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffTQList, solidInterTQList, classAxisInfo, 14, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffXJBList, solidInterXJBList, classAxisInfo, 15, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffDCList, solidInterDCList, classAxisInfo, 16, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffZMList, solidInterZMList, classAxisInfo, 17, overObjModule)
                        Else
                            ' On non-horizontal faces, tag 8 combines two sources: the JCL1
                            ' inter/diff pair here and the JCL2 side-diff list on the next call.
                            ' Both add to interJCLModule.
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidDiffJCLList, solidInterJCLList, classAxisInfo, 8, overObjModule)
                            ' This overload takes a single list and no inter list. It is used for
                            ' every side-diff list on non-horizontal faces.
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffJCL2List, classAxisInfo, 8, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffTxjcList, classAxisInfo, 9, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffKJZList, classAxisInfo, 10, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffQZList, classAxisInfo, 11, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffGirderList, classAxisInfo, 12, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffLLList, classAxisInfo, 13, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffTQList, classAxisInfo, 14, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffXJBList, classAxisInfo, 15, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffDCList, classAxisInfo, 16, overObjModule)
                            GetAreaGraphyParam(resultGraphy, curFace, isFrontFace, solidSideDiffZMList, classAxisInfo, 17, overObjModule)
                        End If

                        ' A region that no neighbour overlaps is skipped, so an uncovered region
                        ' adds nothing.
                        If overObjModule Is Nothing OrElse overObjModule.Count = 0 Then Continue For
                        ' The region itself is passed in with priority 0. Only results tagged 1 to
                        ' 17 match a Case below, so a result carrying priority 0 changes no total,
                        ' though its ID is still recorded.
                        Dim curOverObjModule As New BasicOverObjClass1
                        curOverObjModule.priority = 0
                        curOverObjModule.obj = resultGraphy
                        '扣除遮挡的 求体积
                        Dim resultObjModule As List(Of BasicOverObjClass) = Nothing
                        ' GetModuleOverObj combines the region with the collected overlaps and
                        ' returns pieces, each tagged with a priority and carrying an ID.
                        GetModuleOverObj(curOverObjModule, overObjModule, resultObjModule)
                        ' If no pieces come back, nothing is added for this region.
                        If resultObjModule Is Nothing OrElse resultObjModule.Count = 0 Then Continue For
                        For Each curOverObj In resultObjModule
                            ' Each piece's area is divided by 1,000,000 before it is summed. For
                            ' example, a raw area of 2,500,000 contributes 2.5 to the totals.
                            Dim curArea1 As Double = curOverObj.obj.CalcArea / 1000.0 / 1000.0
                            ' Every tag adds the piece to columnVolume and to exactly one of the
                            ' two face records. So for planar faces, columnVolume equals the
                            ' bottom total plus the side total for each tag.
                            Select Case curOverObj.priority
                                Case 1
                                    columnVolume.interZJModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interZJModule += curArea1
                                    Else
                                        zmBrushInfo.interZJModule += curArea1
                                    End If
                                Case 2
                                    columnVolume.interHJDModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interHJDModule += curArea1
                                    Else
                                        zmBrushInfo.interHJDModule += curArea1
                                    End If
                                Case 3
                                    columnVolume.interMtjModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interMtjModule += curArea1
                                    Else
                                        zmBrushInfo.interMtjModule += curArea1
                                    End If
                                Case 4
                                    columnVolume.interDlctModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interDlctModule += curArea1
                                    Else
                                        zmBrushInfo.interDlctModule += curArea1
                                    End If
                                Case 5
                                    columnVolume.interZDModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interZDModule += curArea1
                                    Else
                                        zmBrushInfo.interZDModule += curArea1
                                    End If
                                Case 6
                                    columnVolume.interJsjModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interJsjModule += curArea1
                                    Else
                                        zmBrushInfo.interJsjModule += curArea1
                                    End If
                                Case 7
                                    columnVolume.interPoleModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interPoleModule += curArea1
                                    Else
                                        zmBrushInfo.interPoleModule += curArea1
                                    End If
                                ' Tag 8 gathers area from the JCL1, JCL2 and bottom-cross sources
                                ' into a single field.
                                Case 8
                                    columnVolume.interJCLModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interJCLModule += curArea1
                                    Else
                                        zmBrushInfo.interJCLModule += curArea1
                                    End If
                                Case 9
                                    columnVolume.interTXJCModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interTXJCModule += curArea1
                                    Else
                                        zmBrushInfo.interTXJCModule += curArea1
                                    End If
                                Case 10
                                    columnVolume.interKJZModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interKJZModule += curArea1
                                    Else
                                        zmBrushInfo.interKJZModule += curArea1
                                    End If

                                Case 11
                                    columnVolume.interQZModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interQZModule += curArea1
                                    Else
                                        zmBrushInfo.interQZModule += curArea1
                                    End If
                                Case 12
                                    columnVolume.interGirderModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interGirderModule += curArea1
                                    Else
                                        zmBrushInfo.interGirderModule += curArea1
                                    End If
                                Case 13
                                    columnVolume.interLLModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interLLModule += curArea1
                                    Else
                                        zmBrushInfo.interLLModule += curArea1
                                    End If
                                Case 14
                                    columnVolume.interTQModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interTQModule += curArea1
                                    Else
                                        zmBrushInfo.interTQModule += curArea1
                                    End If
                                Case 15
                                    columnVolume.interXJBModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interXJBModule += curArea1
                                    Else
                                        zmBrushInfo.interXJBModule += curArea1
                                    End If
                                Case 16
                                    columnVolume.interDcModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interDcModule += curArea1
                                    Else
                                        zmBrushInfo.interDcModule += curArea1
                                    End If
                                ' Tag 17 is the last tag handled. A priority above 17 would be
                                ' dropped silently by this Select Case.
                                Case 17
                                    columnVolume.interZMModule += curArea1
                                    If isFrontFace Then
                                        bottomFaceModuleInfo.interZMModule += curArea1
                                    Else
                                        zmBrushInfo.interZMModule += curArea1
                                    End If
                            End Select
                            ' Piece IDs are sorted by face kind: horizontal faces go to the bottom
                            ' collection, and all others go to the side collection.
                            If isFrontFace Then
                                ' The ID's string form is used as the Collection key. Checking
                                ' Contains first avoids the exception that VB Collection.Add
                                ' throws on a duplicate key when one element covers several
                                ' regions or faces.
                                If Not col3DCheckIdBottom.Contains(curOverObj.id.ToString) Then col3DCheckIdBottom.Add(curOverObj.id, curOverObj.id.ToString)
                            Else
                                If Not col3DCheckIdSide.Contains(curOverObj.id.ToString) Then col3DCheckIdSide.Add(curOverObj.id, curOverObj.id.ToString)
                            End If
                        Next
                    Next
                End If
            Else
                ' Non-planar faces skip the 2D projection and measure covered area directly
                ' against the intersection lists built here.
                If isFirst Then
                    ' This GetInterSolid overload returns a single list rather than filling an
                    ' inter/diff pair. Every category is rebuilt here from its raw collection,
                    ' including JCL2 as its own list, and curDc is used for DC.
                    solidInfoZJList = GetInterSolid(jclInterElem.colInterZJ, curSolidElem, colInterElemID, False)
                    solidInfoHJDList = GetInterSolidHJD(jclInterElem.colInterDBHJD, curSolidElem, colInterElemID, False)
                    solidInfoMtjList = GetInterSolid(colInterBottom, curSolidElem, colInterElemID, False)
                    solidInfoDLJCList = GetInterSolid(jclInterElem.colInterDLJC, curSolidElem, colInterElemID, False)
                    solidInfoZDList = GetInterSolid(jclInterElem.colInterZD, curSolidElem, colInterElemID, False)
                    solidInfoJSJList = GetInterSolid(jclInterElem.colInterJSJ, curSolidElem, colInterElemID, False)
                    solidInfoPoleList = GetInterSolid(jclInterElem.colInterPole, curSolidElem, colInterElemID, False)
                    solidInfoJCLList = GetInterSolid(jclInterElem.colInterJCL1, curSolidElem, colInterElemID, False)
                    solidInfoJCL2List = GetInterSolid(jclInterElem.colInterJCL2, curSolidElem, colInterElemID, False)
                    solidInfoTxjcList = GetInterSolid(jclInterElem.colInterTXJC, curSolidElem, colInterElemID, False)
                    solidInfoKJZList = GetInterSolid(jclInterElem.colInterKJZ, curSolidElem, colInterElemID, False)
                    solidInfoQZList = GetInterSolid(jclInterElem.colInterQZ, curSolidElem, colInterElemID, False)
                    solidInfoGirderList = GetInterSolid(jclInterElem.colInterGirder, curSolidElem, colInterElemID, False)
                    solidInfoLLList = GetInterSolid(jclInterElem.colInterLL, curSolidElem, colInterElemID, False)
                    solidInfoTQList = GetInterSolid(jclInterElem.colInterTQ, curSolidElem, colInterElemID, False)
                    solidInfoXJBList = GetInterSolid(jclInterElem.colInterXJB, curSolidElem, colInterElemID, False)
                    solidInfoDCList = GetInterSolid(curDc, curSolidElem, colInterElemID, False)
                    solidInfoZMList = GetInterSolid(jclInterElem.colInterZM, curSolidElem, colInterElemID, False)
                    ' Clearing the flag keeps the lists from being rebuilt on later non-planar
                    ' faces. Those faces therefore use the same intersection results.
                    isFirst = False
                End If
                ' Non-planar faces add each category's covered area to columnVolume. Both JCL
                ' lists add to interJCLModule. Nothing is added to bottomFaceModuleInfo, and no
                ' IDs go to the check collections.
                columnVolume.interZJModule += GetNeedSubArea(curFace, solidInfoZJList, True)
                columnVolume.interHJDModule += GetNeedSubArea(curFace, solidInfoHJDList, True)
                columnVolume.interMtjModule += GetNeedSubArea(curFace, solidInfoMtjList, True)
                columnVolume.interDlctModule += GetNeedSubArea(curFace, solidInfoDLJCList, True)
                columnVolume.interZDModule += GetNeedSubArea(curFace, solidInfoZDList, True)
                columnVolume.interJsjModule += GetNeedSubArea(curFace, solidInfoJSJList, True)
                columnVolume.interPoleModule += GetNeedSubArea(curFace, solidInfoPoleList, True)
                columnVolume.interJCLModule += GetNeedSubArea(curFace, solidInfoJCLList, True)
                columnVolume.interJCLModule += GetNeedSubArea(curFace, solidInfoJCL2List, True)
                columnVolume.interTXJCModule += GetNeedSubArea(curFace, solidInfoTxjcList, True)
                columnVolume.interKJZModule += GetNeedSubArea(curFace, solidInfoKJZList, True)
                columnVolume.interQZModule += GetNeedSubArea(curFace, solidInfoQZList, True)
                columnVolume.interGirderModule += GetNeedSubArea(curFace, solidInfoGirderList, True)
                columnVolume.interLLModule += GetNeedSubArea(curFace, solidInfoLLList, True)
                columnVolume.interTQModule += GetNeedSubArea(curFace, solidInfoTQList, True)
                columnVolume.interXJBModule += GetNeedSubArea(curFace, solidInfoXJBList, True)
                columnVolume.interDcModule += GetNeedSubArea(curFace, solidInfoDCList, True)
                columnVolume.interZMModule += GetNeedSubArea(curFace, solidInfoZMList, True)

                ' The same areas are computed again and added to zmBrushInfo. So every non-planar
                ' face counts as a side face, and both records grow by the same amount per
                ' category.
                zmBrushInfo.interZJModule += GetNeedSubArea(curFace, solidInfoZJList, True)
                zmBrushInfo.interHJDModule += GetNeedSubArea(curFace, solidInfoHJDList, True)
                zmBrushInfo.interMtjModule += GetNeedSubArea(curFace, solidInfoMtjList, True)
                zmBrushInfo.interDlctModule += GetNeedSubArea(curFace, solidInfoDLJCList, True)
                zmBrushInfo.interZDModule += GetNeedSubArea(curFace, solidInfoZDList, True)
                zmBrushInfo.interJsjModule += GetNeedSubArea(curFace, solidInfoJSJList, True)
                zmBrushInfo.interPoleModule += GetNeedSubArea(curFace, solidInfoPoleList, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, solidInfoJCLList, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, solidInfoJCL2List, True)
                zmBrushInfo.interTXJCModule += GetNeedSubArea(curFace, solidInfoTxjcList, True)
                zmBrushInfo.interKJZModule += GetNeedSubArea(curFace, solidInfoKJZList, True)
                zmBrushInfo.interQZModule += GetNeedSubArea(curFace, solidInfoQZList, True)
                zmBrushInfo.interGirderModule += GetNeedSubArea(curFace, solidInfoGirderList, True)
                zmBrushInfo.interLLModule += GetNeedSubArea(curFace, solidInfoLLList, True)
                zmBrushInfo.interTQModule += GetNeedSubArea(curFace, solidInfoTQList, True)
                zmBrushInfo.interXJBModule += GetNeedSubArea(curFace, solidInfoXJBList, True)
                zmBrushInfo.interDcModule += GetNeedSubArea(curFace, solidInfoDCList, True)
                zmBrushInfo.interZMModule += GetNeedSubArea(curFace, solidInfoZMList, True)

            End If
        Next

        ' The IDs gathered by every intersection call in this method are reported together under
        ' calcItem. This only happens after all faces are done.
        AddErrorInfo(curEle, colInterElemID, calcItem)
        ' Only the overall totals are returned. The per-face split reaches the caller through the
        ' two ByRef records.
        Return columnVolume
    End Function


#End Region

End Class
