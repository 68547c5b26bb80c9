' Measures how much of one foundation solid's surface is covered by neighbouring members, per
' member category. The method first intersects the solid with every category of element in
' jclInterElem, keeping each category's lists and sharing colCalc across all of them. It then
' walks the solid's faces. Planar faces become 2D regions that are overlaid with category-tagged
' areas (priorities 1 to 17) and resolved by GetModuleOverObj, while non-planar faces are measured
' with GetNeedSubArea. Every amount is added to the returned total and also to
' bottomFaceModuleInfo (horizontal planar faces) or zmBrushInfo (all other faces). All
' intersection lists must be built before the face loop, and any isError raised during them aborts
' the method.
Option Strict Off
Imports System.Windows
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports System.Math
Imports CptLib

Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' 处理地下结独立基础中 遮蔽面积 和熟料面（层次问题）
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea(JCL As Element, curSolid As Solid, curFaceArr As FaceArray, jclInterElem As JCLInterElem,
                                                       ByRef bottomFaceModuleInfo As VolumeModuleInfo, ByRef zmBrushInfo As VolumeModuleInfo, ByRef col3DCheckIdSide As Collection,
                                                       ByRef col3DCheckIdBottom As Collection, calcItem As String, ByRef isError As Boolean) As VolumeModuleInfo
        ' Running totals for every face. The two ByRef outputs are replaced on every call, so
        ' amounts from an earlier call never carry over, even when the method later returns
        ' Nothing.
        Dim volumeModuleInfo As New VolumeModuleInfo()
        bottomFaceModuleInfo = New VolumeModuleInfo()
        zmBrushInfo = New VolumeModuleInfo()
        ' With no solid or faces, the zeroed total is returned at once. isError is left as the
        ' caller passed it, and AddErrorInfo is not reached.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then
            Return volumeModuleInfo
        End If


        '主体独立基础 墙体 支墩 封头 底部梁
        Dim colJcl As Collection = Nothing
        ' colJcl starts as Nothing and is filled by FilterDc from this element and colInterDC. It
        ' is used for priority 16 both here and on non-planar faces.
        FilterDc(JCL, jclInterElem.colInterDC, colJcl)
        ' bottomEle is simply curSolid under another name. Every category below is intersected
        ' with the whole solid, not only its bottom.
        Dim bottomEle As Solid = curSolid
        ' colCalc is shared by every intersection call in this method and is handed to
        ' AddErrorInfo at the end.
        Dim colCalc As New Collection()
        Dim tmpSameElse As New Collection()
        Dim col As Collection = Nothing

        ' colInterMtj and colInterSlabEdge are merged into one collection, so both kinds of
        ' element are counted together under priority 3 and interMtjModule.
        AddTwoCollection(jclInterElem.colInterMtj,
                                        jclInterElem.colInterSlabEdge, col)
        Dim oTmpSameElse As New List(Of SolidInfo)()
        Dim tmpSameElseHJD As New List(Of SolidInfo)

        Dim oTmpSameElseHJD As New List(Of SolidInfo)
        ' The HJD category uses its own intersection routine. As with the categories below, the
        ' third argument gets one list and the fourth another, and both are later passed to
        ' GetAreaGraphyParam as priority 2.
        GetInterSolidHJD(bottomEle,
                         jclInterElem.colInterDBHJD, tmpSameElseHJD, oTmpSameElseHJD, colCalc, isError)
        ' Every category check returns Nothing immediately. Later categories and AddErrorInfo are
        ' then skipped, and the caller is left with the freshly emptied ByRef outputs.
        If isError Then
            Return Nothing
        End If
        Dim tmpSameElseZJ As New List(Of SolidInfo)
        Dim sameElse As New List(Of SolidInfo)
        Dim oTmpSameElseZJ As New List(Of SolidInfo)
        ' Priority 1. sameElse and oTmpSameElseZJ feed every planar face. tmpSameElseZJ stays
        ' empty until the non-planar branch fills it.
        GetInterSolid(bottomEle, jclInterElem.colInterZJ, sameElse, oTmpSameElseZJ, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseMtj As New List(Of SolidInfo)
        Dim sameElseMtj As New List(Of SolidInfo)
        Dim oTmpSameElseMtj As New List(Of SolidInfo)
        ' Priority 3 uses the merged column-cap and slab-edge collection built above.
        GetInterSolid(bottomEle, col, sameElseMtj, oTmpSameElseMtj, colCalc, isError)
        If isError Then
            Return Nothing
        End If


        Dim tmpSameElseDLJC As New List(Of SolidInfo)
        Dim sameElseDLJC As New List(Of SolidInfo)
        Dim oTmpSameElseDLJC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterDLJC, sameElseDLJC, oTmpSameElseDLJC, colCalc, isError)
        If isError Then
            Return Nothing
        End If


        Dim tmpSameElseZD As New List(Of SolidInfo)
        Dim sameElseZD As New List(Of SolidInfo)
        Dim oTmpSameElseZD As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterZD, sameElseZD, oTmpSameElseZD, colCalc, isError)
        If isError Then
            Return Nothing
        End If


        Dim tmpSameElseJSJ As New List(Of SolidInfo)
        Dim sameElseJSJ As New List(Of SolidInfo)
        Dim oTmpSameElseJSJ As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterJSJ, sameElseJSJ, oTmpSameElseJSJ, colCalc, isError)
        If isError Then
            Return Nothing
        End If
        Dim tmpSameElsePole As New List(Of SolidInfo)
        Dim sameElsePole As New List(Of SolidInfo)
        Dim oTmpSameElsePole As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterPole, sameElsePole, oTmpSameElsePole, colCalc, isError)
        If isError Then
            Return Nothing
        End If
        Dim tmpSameElseJCL1 As New List(Of SolidInfo)
        Dim sameElseJCL1 As New List(Of SolidInfo)
        Dim oTmpSameElseJCL1 As New List(Of SolidInfo)
        ' colInterJCL1 supplies only intersection lists, which are used for priority 8 on planar
        ' side faces.
        GetInterSolid(bottomEle, jclInterElem.colInterJCL1, sameElseJCL1, oTmpSameElseJCL1, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseJCL As New List(Of SolidInfo)
        Dim oTmpSameElseJCL As New List(Of SolidInfo)
        Dim tmpDiffElseJCL As New List(Of SolidInfo)
        ' colInterJCL2 goes through GetInterAndDiffSolid. Only its second list, tmpDiffElseJCL, is
        ' used later, again as priority 8 on planar side faces. Horizontal faces take priority 8
        ' from colBottomCrossJcl instead.
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterJCL2, oTmpSameElseJCL, tmpDiffElseJCL, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseDC As New List(Of SolidInfo)
        Dim oTmpSameElseDC As New List(Of SolidInfo)
        ' colBottomCrossJcl is the priority-8 source for horizontal planar faces only.
        GetInterSolid(bottomEle, jclInterElem.colBottomCrossJcl, tmpSameElseDC, oTmpSameElseDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If
        '预应力时有用
        Dim tmpSameElseTXJC As New List(Of SolidInfo)
        Dim oTmpSameElseTXJC As New List(Of SolidInfo)
        Dim tmpDiffElseTXJC As New List(Of SolidInfo)
        ' From here on, each category (TXJC, KJZ, QZ, Girder, LL, TQ, XJB, colJcl, ZM) is
        ' intersected twice. GetInterAndDiffSolid produces the list that side faces use, and the
        ' GetInterSolid call right after it produces the lists that horizontal faces use.
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterTXJC, oTmpSameElseTXJC, tmpDiffElseTXJC, colCalc, isError)
        If isError Then
            Return Nothing
        End If
        '预应力时有用
        Dim tmpSameElseTXJCDC As New List(Of SolidInfo)
        Dim oTmpSameElseTXJCDC As New List(Of SolidInfo)
        ' Horizontal-face lists for priority 9, taken from the same colInterTXJC collection as the
        ' side-face list above.
        GetInterSolid(bottomEle, jclInterElem.colInterTXJC, tmpSameElseTXJCDC, oTmpSameElseTXJCDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseKJZ As New List(Of SolidInfo)
        Dim oTmpSameElseKJZ As New List(Of SolidInfo)
        Dim tmpDiffElseKJZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterKJZ, oTmpSameElseKJZ, tmpDiffElseKJZ, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseKJZDC As New List(Of SolidInfo)
        Dim oTmpSameElseKJZDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterKJZ, tmpSameElseKJZDC, oTmpSameElseKJZDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If
        Dim tmpSameElseQZ As New List(Of SolidInfo)
        Dim oTmpSameElseQZ As New List(Of SolidInfo)
        Dim tmpDiffElseQZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterQZ, oTmpSameElseQZ, tmpDiffElseQZ, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseQZDC As New List(Of SolidInfo)
        Dim oTmpSameElseQZDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterQZ, tmpSameElseQZDC, oTmpSameElseQZDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseGirder As New List(Of SolidInfo)
        Dim oTmpSameElseGirder As New List(Of SolidInfo)
        Dim tmpDiffElseGirder As New List(Of SolidInfo)
        ' Priority 12 for side faces. The GetInterSolid call below gives the horizontal-face lists
        ' for the same girder collection.
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterGirder, oTmpSameElseGirder, tmpDiffElseGirder, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseGirderDC As New List(Of SolidInfo)
        Dim oTmpSameElseGirderDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterGirder, tmpSameElseGirderDC, oTmpSameElseGirderDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseLL As New List(Of SolidInfo)
        Dim oTmpSameElseLL As New List(Of SolidInfo)
        Dim tmpDiffElseLL As New List(Of SolidInfo)
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterLL, oTmpSameElseLL, tmpDiffElseLL, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseLLDC As New List(Of SolidInfo)
        Dim oTmpSameElseLLDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterLL, tmpSameElseLLDC, oTmpSameElseLLDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseTQ As New List(Of SolidInfo)
        Dim oTmpSameElseTQ As New List(Of SolidInfo)
        Dim tmpDiffElseTQ As New List(Of SolidInfo)
        ' Priority 14 for side faces. The TQ category follows the same two-call pattern as the
        ' others.
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterTQ, oTmpSameElseTQ, tmpDiffElseTQ, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseTQDC As New List(Of SolidInfo)
        Dim oTmpSameElseTQDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterTQ, tmpSameElseTQDC, oTmpSameElseTQDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseXJB As New List(Of SolidInfo)
        Dim oTmpSameElseXJB As New List(Of SolidInfo)
        Dim tmpDiffElseXJB As New List(Of SolidInfo)
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterXJB, oTmpSameElseXJB, tmpDiffElseXJB, colCalc,
                             isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseXJBDC As New List(Of SolidInfo)
        Dim oTmpSameElseXJBDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterXJB, tmpSameElseXJBDC, oTmpSameElseXJBDC, colCalc,
                     isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseDC2 As New List(Of SolidInfo)
        Dim oTmpSameElseDC2 As New List(Of SolidInfo)
        Dim tmpDiffElseDC2 As New List(Of SolidInfo)
        ' colInterDC went through FilterDc at the start, into colJcl. Here its diff list and
        ' intersection list feed priority 16 on side and bottom faces.
        GetInterAndDiffSolid(bottomEle, colJcl, oTmpSameElseDC2, tmpDiffElseDC2, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseDC2DC As New List(Of SolidInfo)
        Dim oTmpSameElseDC2DC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, colJcl, tmpSameElseDC2DC, oTmpSameElseDC2DC, colCalc, isError)
        If isError Then
            Return Nothing
        End If


        Dim tmpSameElseZM As New List(Of SolidInfo)
        Dim oTmpSameElseZM As New List(Of SolidInfo)
        Dim tmpDiffElseZM As New List(Of SolidInfo)
        ' Priority 17 for side faces. The intersection call after it supplies the horizontal-face
        ' lists, and it is the last category prepared before the face loop.
        GetInterAndDiffSolid(bottomEle, jclInterElem.colInterZM, oTmpSameElseZM, tmpDiffElseZM, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        Dim tmpSameElseZMDC As New List(Of SolidInfo)
        Dim oTmpSameElseZMDC As New List(Of SolidInfo)
        GetInterSolid(bottomEle, jclInterElem.colInterZM, tmpSameElseZMDC, oTmpSameElseZMDC, colCalc, isError)
        If isError Then
            Return Nothing
        End If

        ' These locals receive the face's local axes and origin from GetRelativeCoordinate. xRef
        ' and yRef are never changed in this method, so sideAxisInfo always gets 0.0 for both.
        Dim tmAxisX As Line = Nothing
        Dim tmAxisY As Line = Nothing
        Dim origin As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim xRef As Double = 0.0
        Dim yRef As Double = 0.0
        Dim xyzRef As String = BasicInformation.constZ
        ' A single AxisInformation instance is overwritten for each planar face before use, so it
        ' only ever holds the current face's axes.
        Dim sideAxisInfo As New MTJClass.AxisInformation()
        ' isSide stays True until the first non-planar face, which lets that face's intersection
        ' lists be built once and reused for every later non-planar face.
        Dim isSide As Boolean = True
        Dim sideSameElseHJD As List(Of SolidInfo) = Nothing
        ' Faces are visited in the order the FaceArray gives them. Amounts from every face
        ' accumulate into the same three objects.
        For Each curFace As Face In curFaceArr
            If TypeOf curFace Is PlanarFace Then
                Dim isBottom As Boolean = False
                ' A planar face has one normal, so sampling it at (0.5, 0.5) is enough. A Z
                ' component within PRECISION of +1 or -1 marks the face as horizontal, so top
                ' faces count as bottom too. For example, normal (0,0,-1) gives Z+1 = 0, so the
                ' face is horizontal. Normal (1,0,0) leaves isBottom False.
                If Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isBottom = True
                End If
                '获取与面平行且又过该面中点的线
                If CalcGeometry3D.GetRelativeCoordinate(curFace, tmAxisX, tmAxisY, origin, vectorX, vectorY,
                                                        xyzRef) Then
                    ' This block runs only when GetRelativeCoordinate succeeds. If it fails, the
                    ' planar face adds no area and records no ids.
                    sideAxisInfo.axisX = tmAxisX
                    sideAxisInfo.axisY = tmAxisY
                    sideAxisInfo.originPt = origin
                    sideAxisInfo.vectorX = vectorX
                    sideAxisInfo.vectorY = vectorY
                    sideAxisInfo.yRef = yRef
                    sideAxisInfo.xRef = xRef
                    sideAxisInfo.xyzRef = xyzRef
                    Dim curFaceGraphy As GraphicsWithHole() = Nothing
                    ' Horizontal faces are converted to regions without axis data. Other planar
                    ' faces are converted using the local axes just stored in sideAxisInfo.
                    If isBottom Then
                        CalcTransform.TransformFaceToAreaGraphy(curFace, curFaceGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, sideAxisInfo, curFaceGraphy)
                    End If

                    If curFaceGraphy IsNot Nothing Then

                        ' Each region of the face (a GraphicsWithHole) is resolved on its own,
                        ' with its own overlay list.
                        For Each curGraphy In curFaceGraphy
                            ' Starts as Nothing and is filled by the GetAreaGraphyParam calls
                            ' below. If none of them adds anything, the region contributes no
                            ' area.
                            Dim tmpAreaInfoDataList As List(Of BasicOverObjClass1) = Nothing
                            ' The number passed last but one is the priority that the Select Case
                            ' below maps to a field. Changing it moves that category's area into
                            ' another field. Each call passes the fourth-argument list from the
                            ' intersection step first, then the third.
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseZJ, sameElse,
                                                            sideAxisInfo, 1, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseHJD, tmpSameElseHJD,
                                                            sideAxisInfo, 2, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseMtj, sameElseMtj,
                                                            sideAxisInfo, 3, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseDLJC, sameElseDLJC,
                                                            sideAxisInfo, 4, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseZD, sameElseZD,
                                                            sideAxisInfo, 5, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseJSJ, sameElseJSJ,
                                                            sideAxisInfo, 6, tmpAreaInfoDataList)
                            GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElsePole, sameElsePole,
                                                            sideAxisInfo, 7, tmpAreaInfoDataList)

                            ' Priorities 1 to 7 come from the same lists for every planar face.
                            ' Priorities 8 to 17 switch source by face kind: intersection lists
                            ' for horizontal faces, and difference lists from GetInterAndDiffSolid
                            ' for side faces.
                            If isBottom Then
                                ' On horizontal faces, priority 8 comes from colBottomCrossJcl
                                ' rather than from either JCL collection.
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseDC, tmpSameElseDC,
                                                               sideAxisInfo, 8, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseTXJCDC, tmpSameElseTXJCDC,
                                                               sideAxisInfo, 9, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseKJZDC, tmpSameElseKJZDC,
                                                               sideAxisInfo, 10, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseQZDC, tmpSameElseQZDC,
                                                               sideAxisInfo, 11, tmpAreaInfoDataList)

                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseGirderDC, tmpSameElseGirderDC,
                                                               sideAxisInfo, 12, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseLLDC, tmpSameElseLLDC,
                                                               sideAxisInfo, 13, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseTQDC, tmpSameElseTQDC,
                                                               sideAxisInfo, 14, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseXJBDC, tmpSameElseXJBDC,
                                                               sideAxisInfo, 15, tmpAreaInfoDataList)

                                ' Priority 16 on horizontal faces uses the intersection lists from
                                ' the filtered colJcl.
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseDC2DC, tmpSameElseDC2DC,
                                                               sideAxisInfo, 16, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseZMDC, tmpSameElseZMDC,
                                                               sideAxisInfo, 17, tmpAreaInfoDataList)
                            Else
                                ' On side faces, two sources share priority 8: the colInterJCL1
                                ' intersection lists and the colInterJCL2 difference list on the
                                ' next line.
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, oTmpSameElseJCL1, sameElseJCL1,
                                                               sideAxisInfo, 8, tmpAreaInfoDataList)
                                ' This overload takes a single list, the difference list from
                                ' GetInterAndDiffSolid, instead of the intersection pair.
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseJCL,
                                                               sideAxisInfo, 8, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseTXJC,
                                                               sideAxisInfo, 9, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseKJZ,
                                                               sideAxisInfo, 10, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseQZ,
                                                               sideAxisInfo, 11, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom,
                                                   tmpDiffElseGirder,
                                                               sideAxisInfo, 12, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseLL,
                                                               sideAxisInfo, 13, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseTQ,
                                                               sideAxisInfo, 14, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseXJB,
                                                               sideAxisInfo, 15, tmpAreaInfoDataList)
                                ' Priority 16 on side faces uses the difference list from the
                                ' filtered colJcl.
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseDC2,
                                                               sideAxisInfo, 16, tmpAreaInfoDataList)
                                GetAreaGraphyParam(curGraphy, curFace, isBottom, tmpDiffElseZM,
                                                               sideAxisInfo, 17, tmpAreaInfoDataList)
                            End If


                            '获取最终剩余面积 0 有扣减 1 无扣减
                            If tmpAreaInfoDataList IsNot Nothing AndAlso tmpAreaInfoDataList.Count Then
                                ' The whole region is entered as the base object with priority 0,
                                ' and the collected category areas are overlaid on it.
                                Dim basicOverObjClass1 As New BasicOverObjClass1()
                                basicOverObjClass1.priority = 0
                                basicOverObjClass1.obj = curGraphy
                                Dim retOverItems As List(Of BasicOverObjClass) = Nothing
                                ' GetModuleOverObj splits the region against the overlay list into
                                ' pieces, each carrying a priority, a geometry object and an id.
                                GetModuleOverObj(basicOverObjClass1, tmpAreaInfoDataList, retOverItems)
                                ' Count is used directly as a condition, which Option Strict Off
                                ' allows: any non-zero count is True.
                                If retOverItems IsNot Nothing AndAlso retOverItems.Count Then
                                    For Each retOverItem In retOverItems
                                        ' CalcArea is divided by 1000 twice, scaling the result
                                        ' down by a factor of 1,000,000. For example, 2,500,000
                                        ' becomes 2.5.
                                        Dim area As Double = retOverItem.obj.CalcArea() / 1000 / 1000 '每个小面域的面积
                                        ' Each matched priority adds the piece to the total and to
                                        ' exactly one of bottomFaceModuleInfo or zmBrushInfo. For
                                        ' planar faces, each total field therefore equals the sum
                                        ' of those two fields. A priority with no Case, such as 0,
                                        ' adds no area.
                                        Select Case retOverItem.priority
                                            Case 1
                                                '主体遮蔽
                                                volumeModuleInfo.interZJModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interZJModule += area
                                                Else
                                                    zmBrushInfo.interZJModule += area
                                                End If
                                            Case 2
                                                '基础独立  --已经属于基础地下的范畴
                                                volumeModuleInfo.interHJDModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interHJDModule += area
                                                Else
                                                    zmBrushInfo.interHJDModule += area
                                                End If
                                            Case 3
                                                '柱帽
                                                volumeModuleInfo.interMtjModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interMtjModule += area
                                                Else
                                                    zmBrushInfo.interMtjModule += area
                                                End If
                                            Case 4
                                                '底梁交叉
                                                volumeModuleInfo.interDlctModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interDlctModule += area
                                                Else
                                                    zmBrushInfo.interDlctModule += area
                                                End If
                                            Case 5
                                                '承台地
                                                volumeModuleInfo.interZDModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interZDModule += area
                                                Else
                                                    zmBrushInfo.interZDModule += area
                                                End If
                                            Case 6
                                                '集水井
                                                volumeModuleInfo.interJsjModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interJsjModule += area
                                                Else
                                                    zmBrushInfo.interJsjModule += area
                                                End If
                                            Case 7
                                                '支墩
                                                volumeModuleInfo.interPoleModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interPoleModule += area
                                                Else
                                                    zmBrushInfo.interPoleModule += area
                                                End If
                                            ' Priority 8 collects colBottomCrossJcl on horizontal
                                            ' faces, and colInterJCL1 plus colInterJCL2 on side
                                            ' faces.
                                            Case 8
                                                '桩基础，桩独立
                                                volumeModuleInfo.interJCLModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interJCLModule += area
                                                Else
                                                    zmBrushInfo.interJCLModule += area
                                                End If
                                            Case 9
                                                '抗拔桩，抗压桩
                                                volumeModuleInfo.interTXJCModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interTXJCModule += area
                                                Else
                                                    zmBrushInfo.interTXJCModule += area
                                                End If
                                            Case 10
                                                '抗剪钻孔桩遮蔽
                                                volumeModuleInfo.interKJZModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interKJZModule += area
                                                Else
                                                    zmBrushInfo.interKJZModule += area
                                                End If
                                            Case 11
                                                '桥墩遮蔽
                                                volumeModuleInfo.interQZModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interQZModule += area
                                                Else
                                                    zmBrushInfo.interQZModule += area
                                                End If
                                            ' Priority 12 comes from colInterGirder through both
                                            ' its intersection and difference lists.
                                            Case 12
                                                volumeModuleInfo.interGirderModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interGirderModule += area
                                                Else
                                                    zmBrushInfo.interGirderModule += area
                                                End If
                                            Case 13
                                                '连梁遮蔽体积
                                                volumeModuleInfo.interLLModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interLLModule += area
                                                Else
                                                    zmBrushInfo.interLLModule += area
                                                End If
                                            Case 14
                                                '天桥遮蔽体积和土墙垛遮蔽体积和
                                                volumeModuleInfo.interTQModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interTQModule += area
                                                Else
                                                    zmBrushInfo.interTQModule += area
                                                End If
                                            Case 15
                                                '限位块
                                                volumeModuleInfo.interXJBModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interXJBModule += area
                                                Else
                                                    zmBrushInfo.interXJBModule += area
                                                End If
                                            ' Priority 16 comes from colJcl, the collection
                                            ' FilterDc produced.
                                            Case 16
                                                '底部横穿梁遮蔽
                                                volumeModuleInfo.interDcModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interDcModule += area
                                                Else
                                                    zmBrushInfo.interDcModule += area
                                                End If

                                            Case 17
                                                '集水坑遮蔽
                                                volumeModuleInfo.interZMModule += area
                                                If isBottom Then
                                                    bottomFaceModuleInfo.interZMModule += area
                                                Else
                                                    zmBrushInfo.interZMModule += area
                                                End If
                                        End Select
                                        ' Every piece's id is recorded by face kind, whatever its
                                        ' priority, including pieces that matched no Case. Both
                                        ' collections must already exist when the caller passes
                                        ' them in, because they are used without a null check.
                                        If isBottom Then
                                            ' The id string is the key, and the Contains check
                                            ' stops Collection.Add from throwing on a duplicate
                                            ' key when the same id appears in several pieces or
                                            ' faces.
                                            If Not col3DCheckIdBottom.Contains(retOverItem.id.ToString()) Then
                                                col3DCheckIdBottom.Add(retOverItem.id, retOverItem.id.ToString())
                                            End If
                                        Else
                                            If Not col3DCheckIdSide.Contains(retOverItem.id.ToString()) Then
                                                col3DCheckIdSide.Add(retOverItem.id, retOverItem.id.ToString())
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' Non-planar faces skip the region overlay. The first one builds, through the
                ' list-returning overload of GetInterSolid, one list per category, and all later
                ' non-planar faces reuse those lists.
                If isSide Then
                    ' These intersections add to colCalc, like the earlier ones, but no isError
                    ' check follows them.
                    Dim newOSideSameElse As Collection = jclInterElem.colInterZJ
                    tmpSameElseZJ = GetInterSolid(newOSideSameElse, bottomEle, colCalc, False)
                    ' HJD gets its own list here, separate from the lists used for planar faces.
                    sideSameElseHJD = GetInterSolidHJD(jclInterElem.colInterDBHJD, bottomEle, colCalc, False)
                    tmpSameElseMtj = GetInterSolid(col, bottomEle, colCalc, False)
                    tmpSameElseDLJC = GetInterSolid(jclInterElem.colInterDLJC, bottomEle, colCalc, False)
                    tmpSameElseZD = GetInterSolid(jclInterElem.colInterZD, bottomEle, colCalc, False)
                    tmpSameElseJSJ = GetInterSolid(jclInterElem.colInterJSJ, bottomEle, colCalc, False)
                    tmpSameElsePole = GetInterSolid(jclInterElem.colInterPole, bottomEle, colCalc, False)
                    tmpSameElseJCL1 = GetInterSolid(jclInterElem.colInterJCL1, bottomEle, colCalc, False)
                    ' On non-planar faces, colInterJCL2 contributes through an intersection list
                    ' rather than the difference list used on planar side faces.
                    tmpSameElseJCL = GetInterSolid(jclInterElem.colInterJCL2, bottomEle, colCalc, False)
                    '预应力时有用
                    tmpSameElseTXJC = GetInterSolid(jclInterElem.colInterTXJC, bottomEle, colCalc, False)
                    tmpSameElseKJZ = GetInterSolid(jclInterElem.colInterKJZ, bottomEle, colCalc, False)
                    tmpSameElseQZ = GetInterSolid(jclInterElem.colInterQZ, bottomEle, colCalc, False)
                    tmpSameElseGirder = GetInterSolid(jclInterElem.colInterGirder, bottomEle, colCalc, False)
                    tmpSameElseLL = GetInterSolid(jclInterElem.colInterLL, bottomEle, colCalc, False)
                    tmpSameElseTQ = GetInterSolid(jclInterElem.colInterTQ, bottomEle, colCalc, False)
                    tmpSameElseXJB = GetInterSolid(jclInterElem.colInterXJB, bottomEle, colCalc, False)
                    ' The filtered colJcl feeds interDcModule on non-planar faces as well.
                    tmpSameElseDC2 = GetInterSolid(colJcl, bottomEle, colCalc, False)
                    tmpSameElseZM = GetInterSolid(jclInterElem.colInterZM, bottomEle, colCalc, False)

                    ' Clearing the flag keeps later non-planar faces from recomputing these lists.
                    isSide = False
                End If

                '计算面积时需扣掉的遮蔽面积
                volumeModuleInfo.interZJModule += GetNeedSubArea(curFace, tmpSameElseZJ, True)
                volumeModuleInfo.interHJDModule += GetNeedSubArea(curFace, sideSameElseHJD, True)
                volumeModuleInfo.interMtjModule += GetNeedSubArea(curFace, tmpSameElseMtj, True)
                volumeModuleInfo.interDlctModule += GetNeedSubArea(curFace, tmpSameElseDLJC, True)
                volumeModuleInfo.interZDModule += GetNeedSubArea(curFace, tmpSameElseZD, True)
                volumeModuleInfo.interJsjModule += GetNeedSubArea(curFace, tmpSameElseJSJ, True)
                volumeModuleInfo.interPoleModule += GetNeedSubArea(curFace, tmpSameElsePole, True)
                ' colInterJCL1 and colInterJCL2 both add to interJCLModule, matching their shared
                ' priority 8 on planar side faces.
                volumeModuleInfo.interJCLModule += GetNeedSubArea(curFace, tmpSameElseJCL1, True)
                volumeModuleInfo.interJCLModule += GetNeedSubArea(curFace, tmpSameElseJCL, True)
                volumeModuleInfo.interTXJCModule += GetNeedSubArea(curFace, tmpSameElseTXJC, True)
                volumeModuleInfo.interKJZModule += GetNeedSubArea(curFace, tmpSameElseKJZ, True)
                volumeModuleInfo.interQZModule += GetNeedSubArea(curFace, tmpSameElseQZ, True)
                volumeModuleInfo.interGirderModule += GetNeedSubArea(curFace, tmpSameElseGirder, True)
                volumeModuleInfo.interLLModule += GetNeedSubArea(curFace, tmpSameElseLL, True)
                volumeModuleInfo.interTQModule += GetNeedSubArea(curFace, tmpSameElseTQ, True)
                volumeModuleInfo.interXJBModule += GetNeedSubArea(curFace, tmpSameElseXJB, True)
                volumeModuleInfo.interDcModule += GetNeedSubArea(curFace, tmpSameElseDC2, True)
                volumeModuleInfo.interZMModule += GetNeedSubArea(curFace, tmpSameElseZM, True)

                ' Non-planar faces count toward zmBrushInfo and the total only, never toward
                ' bottomFaceModuleInfo. GetNeedSubArea is called again with the same arguments for
                ' this second target.
                zmBrushInfo.interZJModule += GetNeedSubArea(curFace, tmpSameElseZJ, True)
                zmBrushInfo.interHJDModule += GetNeedSubArea(curFace, sideSameElseHJD, True)
                zmBrushInfo.interMtjModule += GetNeedSubArea(curFace, tmpSameElseMtj, True)
                zmBrushInfo.interDlctModule += GetNeedSubArea(curFace, tmpSameElseDLJC, True)
                zmBrushInfo.interZDModule += GetNeedSubArea(curFace, tmpSameElseZD, True)
                zmBrushInfo.interJsjModule += GetNeedSubArea(curFace, tmpSameElseJSJ, True)
                zmBrushInfo.interPoleModule += GetNeedSubArea(curFace, tmpSameElsePole, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, tmpSameElseJCL1, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, tmpSameElseJCL, True)
                zmBrushInfo.interTXJCModule += GetNeedSubArea(curFace, tmpSameElseTXJC, True)
                zmBrushInfo.interKJZModule += GetNeedSubArea(curFace, tmpSameElseKJZ, True)
                zmBrushInfo.interQZModule += GetNeedSubArea(curFace, tmpSameElseQZ, True)
                zmBrushInfo.interGirderModule += GetNeedSubArea(curFace, tmpSameElseGirder, True)
                zmBrushInfo.interLLModule += GetNeedSubArea(curFace, tmpSameElseLL, True)
                zmBrushInfo.interTQModule += GetNeedSubArea(curFace, tmpSameElseTQ, True)
                zmBrushInfo.interXJBModule += GetNeedSubArea(curFace, tmpSameElseXJB, True)
                zmBrushInfo.interDcModule += GetNeedSubArea(curFace, tmpSameElseDC2, True)
                zmBrushInfo.interZMModule += GetNeedSubArea(curFace, tmpSameElseZM, True)

            End If
        Next

        ' curEle is not declared in this method, so it comes from the enclosing class or its base.
        ' This call is reached only when no intersection step raised isError, and it receives
        ' colCalc as gathered from all of them.
        AddErrorInfo(curEle, colCalc, calcItem)
        ' The return holds the combined amounts. Callers read the horizontal and side splits
        ' through the ByRef outputs.
        Return volumeModuleInfo
    End Function

End Class
