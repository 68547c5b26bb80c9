' Measures, for one girder, how much of its mould face area is overlapped by each category of
' intersecting element, and optionally how much of a separate set of Dt faces is left after the
' same overlaps are removed. The girder solid is first cut against every element group held in
' girderInterElem. This yields per-group error and difference (or slot) lists, plus one shared
' allSolidError collection. Each face is then measured in one of two ways: planar faces are
' projected to 2D area graphics and overlapped with those lists under a priority tag, and other
' faces are intersected in 3D with group solids that are built once, on demand. Mould overlaps add
' to the returned GirderModuleInfo, Dt overlaps subtract from the ByRef DtArea, and every
' overlapping element id goes into col3DCheckId. AddErrorInfo reports allSolidError once, at the
' end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports ElevationLib
Imports CptLib
Imports CommonLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns per-category overlap totals in the inter*Module fields. The result is the freshly
    ''' created object when mouldFace is Nothing or empty, and Nothing as soon as any group helper
    ''' sets isError. DtArea and col3DCheckId are added to and never reset, so the caller keeps
    ''' whatever they held before the call. The four isDed flags reach only the TWall helper.
    ''' bottomFace is skipped in both face loops unless isAddBottom is True.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea1(curEle As Element, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedParallel3 As Boolean, isDedUnparallel As Boolean, isAddDt As Boolean, mouldFace As Collection, dtFace As Collection, girderInterElem As GirderModuleInterElem, isAddBottom As Boolean, bottomFace As Face, ByRef DtArea As Double, ByRef col3DCheckId As Collection, calcItem As String, ByRef isError As Boolean) As GirderModuleInfo
        Dim grdRtn As New GirderModuleInfo
        ' Unlike the error exits below, this returns the result object rather than Nothing, and it
        ' leaves DtArea, col3DCheckId and the error reporting untouched.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            Return grdRtn
        End If
        ' This is the single girder solid that every group helper below, and every lazily built 3D
        ' list later, is cut against.
        Dim srcGirderSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
        Dim interSolid As New Collection
        Dim allSolidError As New Collection    '用于保存所有第三种情况的实体
        '这段主要是处理材料和错误两个集合一起计算的，Dt不参与。
        Dim girdYZZIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZZDifferenceResSolidError As New List(Of SolidInfo)
        ' The ...IntersectResSolid lists stay empty unless a non-planar face is met; only the 3D
        ' branch fills and reads them, while the planar branch reads the error and difference/slot
        ' lists filled by the helpers below.
        Dim girdYZZIntersectResSolid As New List(Of SolidInfo)
        ' Every group follows one pattern: the helper cuts the girder solid against one
        ' girderInterElem collection, fills the group's third-argument and fourth-argument lists,
        ' hands over the shared allSolidError, and may set isError. The fourth-argument list later
        ' becomes the fourth argument of GetAreaGraphyParam, and the third-argument list becomes
        ' its fifth.
        GetInterAndDiffSolidYZZ(srcGirderSolid, girderInterElem.colInterYZZ, girdYZZDifferenceResSolidError, girdYZZIntersectResSolidError, allSolidError, isError)
        ' isError is checked after each helper, so the first failing group stops every later one.
        ' Returning Nothing here skips AddErrorInfo, and DtArea and col3DCheckId are not yet
        ' touched.
        If isError Then
            Return Nothing
        End If
        Dim girdYZLIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZLDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZLIntersectResSolid As New List(Of SolidInfo)
        ' The YZL group uses its own helper variant; like all the YZ groups it is later tagged
        ' priority 1.
        GetInterAndDiffSolidYZL(srcGirderSolid, girderInterElem.colInterYZL, girdYZLDifferenceResSolidError, girdYZLIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYZQIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZQDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZQIntersectResSolid As New List(Of SolidInfo)
        ' The YZQ group uses its own variant and is tagged priority 1; its pieces can later land
        ' in interYZQModule or interYZNEQModule, depending on the element's class name.
        GetInterAndDiffSolidYZQ(srcGirderSolid, girderInterElem.colInterYZQ, girdYZQDifferenceResSolidError, girdYZQIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYZBIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZBDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZBIntersectResSolid As New List(Of SolidInfo)
        ' The YZB group uses its own variant and is tagged priority 1.
        GetInterAndDiffSolidYZB(srcGirderSolid, girderInterElem.colInterYZB, girdYZBDifferenceResSolidError, girdYZBIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYZYTBIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZYTBDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZYTBIntersectResSolid As New List(Of SolidInfo)
        ' The YZYTB group uses its own variant and is tagged priority 1.
        GetInterAndDiffSolidYZYTB(srcGirderSolid, girderInterElem.colInterYZYTB, girdYZYTBDifferenceResSolidError, girdYZYTBIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYZKTBIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZKTBDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZKTBIntersectResSolid As New List(Of SolidInfo)
        ' The YZKTB group uses its own variant and is tagged priority 1.
        GetInterAndDiffSolidYZKTB(srcGirderSolid, girderInterElem.colInterYZKTB, girdYZKTBDifferenceResSolidError, girdYZKTBIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYZLTIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYZLTDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYZLTIntersectResSolid As New List(Of SolidInfo)
        ' YZLT goes through the generic GetInterAndDiffSolid rather than a dedicated variant, yet
        ' its pieces are still tagged priority 1 and are split by class name like the other YZ
        ' groups.
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterYZLT, girdYZLTDifferenceResSolidError, girdYZLTIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdMTJIntersectResSolidError As New List(Of SolidInfo)
        Dim girdMTJIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdMTJIntersectResSolid As New List(Of SolidInfo)
        ' From MTJ through DLJC, JSJ, JCL, TXJC, SBJC, ZM and Pole, GetInterSolid fills a Slot
        ' list in place of a Difference list. These groups later get priorities 2 to 9 in that
        ' order.
        GetInterSolid(srcGirderSolid, girderInterElem.colInterMTJ, girdMTJIntersectResSolidSlot, girdMTJIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdDLJCIntersectResSolidError As New List(Of SolidInfo)
        Dim girdDLJCIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdDLJCIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterDLJC, girdDLJCIntersectResSolidSlot, girdDLJCIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdJSJIntersectResSolidError As New List(Of SolidInfo)
        Dim girdJSJIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdJSJIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterJSJ, girdJSJIntersectResSolidSlot, girdJSJIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdJCLIntersectResSolidError As New List(Of SolidInfo)
        Dim girdJCLIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdJCLIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterJCL, girdJCLIntersectResSolidSlot, girdJCLIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdTXJCIntersectResSolidError As New List(Of SolidInfo)
        Dim girdTXJCIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdTXJCIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterTXJC, girdTXJCIntersectResSolidSlot, girdTXJCIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdSBJCIntersectResSolidError As New List(Of SolidInfo)
        Dim girdSBJCIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdSBJCIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterSBJC, girdSBJCIntersectResSolidSlot, girdSBJCIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdZMIntersectResSolidError As New List(Of SolidInfo)
        Dim girdZMIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdZMIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterZM, girdZMIntersectResSolidSlot, girdZMIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdPoleIntersectResSolidError As New List(Of SolidInfo)
        Dim girdPoleIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdPoleIntersectResSolid As New List(Of SolidInfo)
        GetInterSolid(srcGirderSolid, girderInterElem.colInterPole, girdPoleIntersectResSolidSlot, girdPoleIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdHJDIntersectResSolidError As New List(Of SolidInfo)
        Dim girdHJDIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdHJDIntersectResSolid As New List(Of SolidInfo)
        ' HJD uses its own slot helper variant and is later tagged priority 10.
        GetInterSolidHJD(srcGirderSolid, girderInterElem.colInterHJD, girdHJDIntersectResSolidSlot, girdHJDIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdTWallIntersectResSolidError As New List(Of SolidInfo)
        Dim girdTWallIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdTWallIntersectResSolid As New List(Of SolidInfo)
        ' This is the only call that receives the four isDed flags; TWall pieces are later tagged
        ' priority 11.
        GetInterAndDiffSolid1(srcGirderSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, _
            girdTWallIntersectResSolidSlot, girdTWallIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdGirderIntersectResSolidError As New List(Of SolidInfo)
        Dim girdGirderIntersectResSolidSlot As New List(Of SolidInfo)
        Dim girdGirderIntersectResSolid As New List(Of SolidInfo)
        ' Girder1 yields a slot list here and Girder2, below, a difference list; both are tagged
        ' priority 12 and both add to interGirderModule.
        GetInterSolid(srcGirderSolid, girderInterElem.colInterGirder1, girdGirderIntersectResSolidSlot, girdGirderIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdGirderIntersectResSolidError2 As New List(Of SolidInfo)
        Dim girdGirderDifferenceResSolidError2 As New List(Of SolidInfo)
        Dim girdGirderIntersectResSolid2 As New List(Of SolidInfo)
        ' Girder2 uses the generic difference helper, but its area step further down uses the
        ' GetAreaGraphyParam overload that takes only the error list.
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterGirder2, girdGirderDifferenceResSolidError2, girdGirderIntersectResSolidError2, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdBoardIntersectResSolidError As New List(Of SolidInfo)
        Dim girdBoardDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdBoardIntersectResSolid As New List(Of SolidInfo)
        ' Board, TYTG, YX and YP follow with the generic difference helper and become priorities
        ' 13 to 16.
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterBoard, girdBoardDifferenceResSolidError, girdBoardIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If

        Dim girdTYTGIntersectResSolidError As New List(Of SolidInfo)
        Dim girdTYTGDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdTYTGIntersectResSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterTYTG, girdTYTGDifferenceResSolidError, girdTYTGIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYXIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYXDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYXIntersectResSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterYX, girdYXDifferenceResSolidError, girdYXIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdYPIntersectResSolidError As New List(Of SolidInfo)
        Dim girdYPDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdYPIntersectResSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterYP, girdYPDifferenceResSolidError, girdYPIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdLJYIntersectResSolidError As New List(Of SolidInfo)
        Dim girdLJYIntersectResSolidError1 As New List(Of SolidInfo)
        Dim girdLJYIntersectResSolid As New List(Of SolidInfo)
        ' LJY passes two lists that are both named as error lists; they take the slots that other
        ' groups fill with difference and error lists, and become priority 17.
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterLJY, girdLJYIntersectResSolidError1, girdLJYIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdStairsIntersectResSolidError As New List(Of SolidInfo)
        Dim girdStairsIntersectResSolidError1 As New List(Of SolidInfo)
        Dim girdStairsIntersectResSolid As New List(Of SolidInfo)
        ' Stairs has its own helper variant and becomes priority 18.
        GetInterAndDiffSolidStair(srcGirderSolid, girderInterElem.colInterStairs, girdStairsIntersectResSolidError1, girdStairsIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        Dim girdStairsLandingIntersectResSolidError As New List(Of SolidInfo)
        Dim girdStairsLandingDifferenceResSolidError As New List(Of SolidInfo)
        Dim girdStairsLandingIntersectResSolid As New List(Of SolidInfo)
        ' StairsLanding uses the generic helper and becomes priority 19, the highest tag used.
        GetInterAndDiffSolid(srcGirderSolid, girderInterElem.colInterStairsLanding, girdStairsLandingDifferenceResSolidError, girdStairsLandingIntersectResSolidError, allSolidError, isError)
        If isError Then
            Return Nothing
        End If
        ' These receive GetRelativeCoordinate's outputs for each planar face and are copied into
        ' axisRtn. Their suffixes do not follow the slots they fill: 0 goes to axisX, 90 to axisY,
        ' 180 to originPt, 45 to vectorX and 135 to vectorY.
        Dim waiLKBPoint0 As Line = Nothing
        Dim waiLKBPoint45 As XYZ = Nothing
        Dim waiLKBPoint90 As Line = Nothing
        Dim waiLKBPoint135 As XYZ = Nothing
        Dim waiLKBPoint180 As XYZ = Nothing
        ' These are never reassigned, so axisRtn.xRef and axisRtn.yRef are set to 0 for every face
        ' in both loops.
        Dim waiLKBOrigx As Double = 0, waiLKBOrigy As Double = 0
        ' The marker is read from the shared string table and passed to each GetRelativeCoordinate
        ' call before it is stored in axisRtn.
        Dim xyzRef As String = ProjectShared.m_str.Item(6834)           '标志符
        ' One AxisInformation is reused for every planar face in both loops. All eight fields are
        ' overwritten before each projection, so a face only ever sees the frame computed for
        ' itself.
        Dim axisRtn As New MTJClass.AxisInformation
        ' This guards one-time construction of the 3D intersection lists. It is shared by the
        ' mould and Dt loops, so whichever loop first meets a non-planar face builds the lists and
        ' the other reuses them.
        Dim isAddModel As Boolean = True
        ' mouldFace is an untyped Collection; For Each casts each item to Face, so a non-Face item
        ' throws InvalidCastException.
        For Each mouldFaceEle As Face In mouldFace
            Dim isParallel As Boolean = False
            ' A face counts as horizontal when its normal at parameter (0.5, 0.5) has Z within
            ' PRECISION of +1 or -1. For example, a downward normal (0, 0, -1) gives |-1 + 1| = 0,
            ' while a vertical side face gives Z = 0 and fails both tests. For a planar face, the
            ' normal is the same everywhere.
            If Abs(mouldFaceEle.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                 Abs(mouldFaceEle.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isParallel = True
            End If
            ' The negation reduces to "isAddBottom is False and this face equals bottomFace". Only
            ' then is the face skipped; with isAddBottom True, every face is measured.
            If Not (isAddBottom OrElse Not mouldFaceEle.Equals(bottomFace)) Then
                Continue For
            End If
            ' Planar faces are measured in 2D through area graphics and overlap priorities. Every
            ' other face type goes to the 3D branch, which uses GetNeedSubArea.
            If TypeOf mouldFaceEle Is PlanarFace Then
                ' When this returns False, the planar face is dropped: nothing is added to grdRtn,
                ' and there is no fallback to the 3D branch.
                If CalcGeometry3D.GetRelativeCoordinate(mouldFaceEle, waiLKBPoint0, waiLKBPoint90, _
                            waiLKBPoint180, waiLKBPoint45, waiLKBPoint135, xyzRef) Then
                    ' The frame is filled only after GetRelativeCoordinate succeeds, so a failed
                    ' face never overwrites the values left by the previous face.
                    axisRtn.axisX = waiLKBPoint0           '特有
                    axisRtn.axisY = waiLKBPoint90          '特有
                    axisRtn.originPt = waiLKBPoint180      '所有
                    axisRtn.vectorX = waiLKBPoint45        '特有
                    axisRtn.vectorY = waiLKBPoint135       '特有
                    axisRtn.yRef = waiLKBOrigy       '所有
                    axisRtn.xRef = waiLKBOrigx       '所有
                    axisRtn.xyzRef = xyzRef     '所有，设置轴线标志
                    ' One face can yield several GraphicsWithHole entries, for example separate
                    ' outlines. Each entry is overlapped and measured on its own.
                    Dim areaGraphys As GraphicsWithHole() = Nothing
                    ' Horizontal faces are projected without the axis frame; inclined and vertical
                    ' faces are projected into the local frame just stored in axisRtn.
                    If isParallel Then
                        CalcTransform.TransformFaceToAreaGraphy(mouldFaceEle, areaGraphys)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(mouldFaceEle, axisRtn, areaGraphys)
                    End If
                    ' If projection produced no graphics, this face adds nothing to any total.
                    If areaGraphys Is Nothing Then
                        Continue For
                    End If
                    ' For each graphic, every group's two lists are passed to GetAreaGraphyParam
                    ' along with that group's priority, and all calls feed the same
                    ' lstAreaGraphy1. The priority decides which result field the overlap area
                    ' ends up in.
                    For Each areaGraphy As GraphicsWithHole In areaGraphys
                        ' The list starts as Nothing for each graphic, and the check after the
                        ' calls treats Nothing and an empty list alike as no overlap.
                        Dim lstAreaGraphy1 As List(Of BasicOverObjClass1) = Nothing
                        '第一个为优先级(1,2,3),第二个为实体,第三类为创建好的实体对应的Id
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZZIntersectResSolidError, _
                                           girdYZZDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        ' All seven YZ groups share priority 1, so their pieces cannot be told
                        ' apart by priority; the Case 1 branch below separates them by the
                        ' overlapped element's class name.
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZLIntersectResSolidError, _
                                           girdYZLDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZQIntersectResSolidError, _
                                            girdYZQDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZBIntersectResSolidError, _
                                            girdYZBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZYTBIntersectResSolidError, _
                                            girdYZYTBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZKTBIntersectResSolidError, _
                                            girdYZKTBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYZLTIntersectResSolidError, _
                                            girdYZLTDifferenceResSolidError, axisRtn, 1, lstAreaGraphy1)
                        ' From here, each group has its own priority, 2 to 19, except that Girder1
                        ' and Girder2 share 12. Each priority maps to exactly one grdRtn field in
                        ' the Select Case below.
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdMTJIntersectResSolidError, _
                                            girdMTJIntersectResSolidSlot, axisRtn, 2, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdDLJCIntersectResSolidError, _
                                            girdDLJCIntersectResSolidSlot, axisRtn, 3, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdJSJIntersectResSolidError, _
                                            girdJSJIntersectResSolidSlot, axisRtn, 4, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdJCLIntersectResSolidError, _
                                            girdJCLIntersectResSolidSlot, axisRtn, 5, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdTXJCIntersectResSolidError, _
                                            girdTXJCIntersectResSolidSlot, axisRtn, 6, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdSBJCIntersectResSolidError, _
                                            girdSBJCIntersectResSolidSlot, axisRtn, 7, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdZMIntersectResSolidError, _
                                            girdZMIntersectResSolidSlot, axisRtn, 8, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdPoleIntersectResSolidError, _
                                            girdPoleIntersectResSolidSlot, axisRtn, 9, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdHJDIntersectResSolidError, _
                                           girdHJDIntersectResSolidSlot, axisRtn, 10, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdTWallIntersectResSolidError, _
                                            girdTWallIntersectResSolidSlot, axisRtn, 11, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdGirderIntersectResSolidError, _
                                            girdGirderIntersectResSolidSlot, axisRtn, 12, lstAreaGraphy1)
                        ' This overload receives only Girder2's error list, under the same
                        ' priority 12 as Girder1.
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdGirderIntersectResSolidError2, _
                                             axisRtn, 12, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdBoardIntersectResSolidError, _
                                           girdBoardDifferenceResSolidError, axisRtn, 13, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdTYTGIntersectResSolidError, _
                                           girdTYTGDifferenceResSolidError, axisRtn, 14, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYXIntersectResSolidError, _
                                           girdYXDifferenceResSolidError, axisRtn, 15, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdYPIntersectResSolidError, _
                                           girdYPDifferenceResSolidError, axisRtn, 16, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdLJYIntersectResSolidError, _
                                           girdLJYIntersectResSolidError1, axisRtn, 17, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdStairsIntersectResSolidError, _
                                           girdStairsIntersectResSolidError1, axisRtn, 18, lstAreaGraphy1)
                        GetAreaGraphyParam(areaGraphy, mouldFaceEle, isParallel, girdStairsLandingIntersectResSolidError, _
                                          girdStairsLandingDifferenceResSolidError, axisRtn, 19, lstAreaGraphy1)
                        ' No group overlaps this graphic, so nothing is measured for it.
                        If lstAreaGraphy1 Is Nothing OrElse lstAreaGraphy1.Count = 0 Then
                            Continue For
                        End If
                        'BasicOverObjClass1只有一份，面层和洞共用一个
                        Dim basicOverObjClass1 As New BasicOverObjClass1
                        ' Priority 0 marks the base graphic and cannot collide with any group tag,
                        ' since those run from 1 to 19.
                        basicOverObjClass1.priority = 0
                        basicOverObjClass1.obj = areaGraphy
                        Dim lstBasicOverObjClass As List(Of BasicOverObjClass) = Nothing
                        ' The base graphic and the tagged overlap pieces go in, and
                        ' BasicOverObjClass pieces come out. The loop below reads each piece's obj
                        ' for area, its priority for the category, and its id for the check list.
                        GetModuleOverObj(basicOverObjClass1, lstAreaGraphy1, lstBasicOverObjClass)
                        ' An empty outcome means nothing remained to count for this graphic.
                        If lstBasicOverObjClass Is Nothing OrElse lstBasicOverObjClass.Count = 0 Then
                            Continue For
                        End If
                        ' Each returned piece adds to exactly one category field at most, and each
                        ' records its element id.
                        For Each basicOverObjClassEle As BasicOverObjClass In lstBasicOverObjClass
                            ' CalcArea is divided by 1000 twice, so 2,500,000 becomes 2.5. Every
                            ' grdRtn field is accumulated on this scale, which matches the
                            ' unscaled GetNeedSubArea values added in the 3D branch.
                            Dim area As Double = (basicOverObjClassEle.obj.CalcArea) / 1000 / 1000
                            ' A piece whose priority lies outside 1 to 19 adds no area, but its id
                            ' is still recorded below.
                            Select Case basicOverObjClassEle.priority
                                Case 1
                                    ' The piece's id is turned into an ElementId and looked up in
                                    ' m_doc. The class name obtained for that element is compared
                                    ' against entries of the shared string table.
                                    Dim elemName As String = MemoryProperDataClass.GetComponentClassName(
                                        m_doc.GetElement(New ElementId(basicOverObjClassEle.id)), m_doc, _
                                                 ProjectShared.m_str.Item(4326))
                                    ' A name that matches no case adds nothing. Two table entries
                                    ' both add to interYZQModule, and interYZNEQModule is reached
                                    ' only through this name match, since it has no group of its
                                    ' own.
                                    Select Case elemName
                                        Case ProjectShared.m_str.Item(11722)
                                            grdRtn.interYZLModule += area
                                        Case ProjectShared.m_str.Item(11732), ProjectShared.m_str.Item(11744)
                                            grdRtn.interYZQModule += area
                                        Case ProjectShared.m_str.Item(11756)
                                            grdRtn.interYZNEQModule += area
                                        Case ProjectShared.m_str.Item(11688)
                                            grdRtn.interYZBModule += area
                                        Case ProjectShared.m_str.Item(11674)
                                            grdRtn.interYZYTBModule += area
                                        Case ProjectShared.m_str.Item(11698)
                                            grdRtn.interYZKTBModule += area
                                        Case ProjectShared.m_str.Item(11712)
                                            grdRtn.interYZZModule += area
                                        Case ProjectShared.m_str.Item(12690)
                                            grdRtn.interYZLTModule += area
                                    End Select
                                Case 2
                                    grdRtn.interMTJModule += area
                                Case 3
                                    grdRtn.interDLJCModule += area
                                Case 4
                                    grdRtn.interJSJModule += area
                                Case 5
                                    grdRtn.interJCLModule += area
                                Case 6
                                    grdRtn.interTXJCModule += area
                                Case 7
                                    grdRtn.interSBJCModule += area
                                Case 8
                                    grdRtn.interZMModule += area
                                Case 9
                                    grdRtn.interPoleModule += area
                                Case 10
                                    grdRtn.interHJDModule += area
                                Case 11
                                    grdRtn.interTWallModule += area
                                ' Pieces from both Girder1 and Girder2 land here because they
                                ' share priority 12.
                                Case 12
                                    grdRtn.interGirderModule += area
                                Case 13
                                    grdRtn.interBoardModule += area
                                Case 14
                                    grdRtn.interTYTGModule += area
                                Case 15
                                    grdRtn.interYXModule += area
                                Case 16
                                    grdRtn.interYPModule += area
                                Case 17
                                    grdRtn.interLJYModule += area
                                Case 18
                                    grdRtn.interStairsModule += area
                                Case 19
                                    grdRtn.interStairsLandingModule += area
                            End Select
                            ' col3DCheckId is a VB Collection keyed by the id's string form, and
                            ' Add throws on a duplicate key. The Contains check keeps one entry
                            ' per element across pieces, graphics and faces, including ids that
                            ' were already present when the method was called.
                            If Not col3DCheckId.Contains(basicOverObjClassEle.id.ToString) Then
                                col3DCheckId.Add(basicOverObjClassEle.id, basicOverObjClassEle.id.ToString)
                            End If
                        Next
                    Next
                End If
            Else
                ' The lists are built only on the first non-planar face reached in either loop,
                ' then reused for every later non-planar face; planar faces never trigger this.
                If isAddModel Then
                    ' These 26 lists are recomputed from girderInterElem and the girder solid
                    ' instead of reusing the error and difference lists above. allSolidError is
                    ' handed to each call, and each call gets the same final False. As in the
                    ' first pass, YZLT uses the generic helper and HJD its own variant.
                    girdYZZIntersectResSolid = GetInterSolidYZZ(girderInterElem.colInterYZZ, srcGirderSolid, allSolidError, False)
                    girdYZLIntersectResSolid = GetInterSolidYZL(girderInterElem.colInterYZL, srcGirderSolid, allSolidError, False)
                    girdYZQIntersectResSolid = GetInterSolidYZQ(girderInterElem.colInterYZQ, srcGirderSolid, allSolidError, False)
                    girdYZBIntersectResSolid = GetInterSolidYZB(girderInterElem.colInterYZB, srcGirderSolid, allSolidError, False)
                    girdYZYTBIntersectResSolid = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, srcGirderSolid, allSolidError, False)
                    girdYZKTBIntersectResSolid = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, srcGirderSolid, allSolidError, False)
                    girdYZLTIntersectResSolid = GetInterSolid(girderInterElem.colInterYZLT, srcGirderSolid, allSolidError, False)
                    girdMTJIntersectResSolid = GetInterSolid(girderInterElem.colInterMTJ, srcGirderSolid, allSolidError, False)
                    girdDLJCIntersectResSolid = GetInterSolid(girderInterElem.colInterDLJC, srcGirderSolid, allSolidError, False)
                    girdJSJIntersectResSolid = GetInterSolid(girderInterElem.colInterJSJ, srcGirderSolid, allSolidError, False)
                    girdJCLIntersectResSolid = GetInterSolid(girderInterElem.colInterJCL, srcGirderSolid, allSolidError, False)
                    girdTXJCIntersectResSolid = GetInterSolid(girderInterElem.colInterTXJC, srcGirderSolid, allSolidError, False)
                    girdSBJCIntersectResSolid = GetInterSolid(girderInterElem.colInterSBJC, srcGirderSolid, allSolidError, False)
                    girdZMIntersectResSolid = GetInterSolid(girderInterElem.colInterZM, srcGirderSolid, allSolidError, False)
                    girdPoleIntersectResSolid = GetInterSolid(girderInterElem.colInterPole, srcGirderSolid, allSolidError, False)
                    girdHJDIntersectResSolid = GetInterSolidHJD(girderInterElem.colInterHJD, srcGirderSolid, allSolidError, False)
                    girdTWallIntersectResSolid = GetInterSolid(girderInterElem.colInterTWall, srcGirderSolid, allSolidError, False)
                    ' Girder1 and Girder2 are built separately here and both add to
                    ' interGirderModule below.
                    girdGirderIntersectResSolid = GetInterSolid(girderInterElem.colInterGirder1, srcGirderSolid, allSolidError, False)
                    girdGirderIntersectResSolid2 = GetInterSolid(girderInterElem.colInterGirder2, srcGirderSolid, allSolidError, False)
                    girdBoardIntersectResSolid = GetInterSolid(girderInterElem.colInterBoard, srcGirderSolid, allSolidError, False)
                    girdTYTGIntersectResSolid = GetInterSolid(girderInterElem.colInterTYTG, srcGirderSolid, allSolidError, False)
                    girdYXIntersectResSolid = GetInterSolid(girderInterElem.colInterYX, srcGirderSolid, allSolidError, False)
                    girdYPIntersectResSolid = GetInterSolid(girderInterElem.colInterYP, srcGirderSolid, allSolidError, False)
                    girdLJYIntersectResSolid = GetInterSolid(girderInterElem.colInterLJY, srcGirderSolid, allSolidError, False)
                    girdStairsIntersectResSolid = GetInterSolid(girderInterElem.colInterStairs, srcGirderSolid, allSolidError, False)
                    girdStairsLandingIntersectResSolid = GetInterSolid(girderInterElem.colInterStairsLanding, srcGirderSolid, allSolidError, False)
                    ' Clearing the flag after the full set is built makes the Dt loop's non-planar
                    ' branch skip its own copy of these calls.
                    isAddModel = False
                End If
                ' Each 3D list's overlap with this face is added unscaled through GetNeedSubArea,
                ' always with True. There is no priority-1 name split on this path, so YZ results
                ' go straight to their own fields and nothing reaches interYZNEQModule.
                grdRtn.interYZZModule += GetNeedSubArea(mouldFaceEle, girdYZZIntersectResSolid, True)
                grdRtn.interYZLModule += GetNeedSubArea(mouldFaceEle, girdYZLIntersectResSolid, True)
                grdRtn.interYZQModule += GetNeedSubArea(mouldFaceEle, girdYZQIntersectResSolid, True)
                grdRtn.interYZBModule += GetNeedSubArea(mouldFaceEle, girdYZBIntersectResSolid, True)
                grdRtn.interYZYTBModule += GetNeedSubArea(mouldFaceEle, girdYZYTBIntersectResSolid, True)
                grdRtn.interYZKTBModule += GetNeedSubArea(mouldFaceEle, girdYZKTBIntersectResSolid, True)
                grdRtn.interYZLTModule += GetNeedSubArea(mouldFaceEle, girdYZLTIntersectResSolid, True)
                grdRtn.interMTJModule += GetNeedSubArea(mouldFaceEle, girdMTJIntersectResSolid, True)
                grdRtn.interDLJCModule += GetNeedSubArea(mouldFaceEle, girdDLJCIntersectResSolid, True)
                grdRtn.interJSJModule += GetNeedSubArea(mouldFaceEle, girdJSJIntersectResSolid, True)
                grdRtn.interJCLModule += GetNeedSubArea(mouldFaceEle, girdJCLIntersectResSolid, True)
                grdRtn.interTXJCModule += GetNeedSubArea(mouldFaceEle, girdTXJCIntersectResSolid, True)
                grdRtn.interSBJCModule += GetNeedSubArea(mouldFaceEle, girdSBJCIntersectResSolid, True)
                grdRtn.interZMModule += GetNeedSubArea(mouldFaceEle, girdZMIntersectResSolid, True)
                grdRtn.interPoleModule += GetNeedSubArea(mouldFaceEle, girdPoleIntersectResSolid, True)
                grdRtn.interHJDModule += GetNeedSubArea(mouldFaceEle, girdHJDIntersectResSolid, True)
                grdRtn.interTWallModule += GetNeedSubArea(mouldFaceEle, girdTWallIntersectResSolid, True)
                ' The two girder lists are added one after the other into the same field.
                grdRtn.interGirderModule += GetNeedSubArea(mouldFaceEle, girdGirderIntersectResSolid, True)
                grdRtn.interGirderModule += GetNeedSubArea(mouldFaceEle, girdGirderIntersectResSolid2, True)
                grdRtn.interBoardModule += GetNeedSubArea(mouldFaceEle, girdBoardIntersectResSolid, True)
                grdRtn.interTYTGModule += GetNeedSubArea(mouldFaceEle, girdTYTGIntersectResSolid, True)
                grdRtn.interYXModule += GetNeedSubArea(mouldFaceEle, girdYXIntersectResSolid, True)
                grdRtn.interYPModule += GetNeedSubArea(mouldFaceEle, girdYPIntersectResSolid, True)
                grdRtn.interLJYModule += GetNeedSubArea(mouldFaceEle, girdLJYIntersectResSolid, True)
                grdRtn.interStairsModule += GetNeedSubArea(mouldFaceEle, girdStairsIntersectResSolid, True)
                grdRtn.interStairsLandingModule += GetNeedSubArea(mouldFaceEle, girdStairsLandingIntersectResSolid, True)
            End If
        Next
        '增加判断isAddBottom为真时需判断，增加一个参数判断是否需加底面，在已有的面软件会自动将面加入，但底面和dtFace相同时才会加入
        If isAddDt AndAlso dtFace IsNot Nothing AndAlso dtFace.Count > 0 Then
            ' Dt faces are processed only when isAddDt is True and dtFace has items. They never
            ' change grdRtn, only DtArea and col3DCheckId, and they reuse the group lists and the
            ' axis frame built for the mould faces.
            For Each DtEle As Face In dtFace
                ' Face.Area is in Revit's internal square feet, and 304.8 × 304.8 converts it to
                ' square millimetres: 6 sq ft becomes 6 × 92,903.04 = 557,418.24. The full area is
                ' added before the bottom-face and coordinate checks, so a Dt face skipped below
                ' keeps its whole area in DtArea.
                DtArea += DtEle.Area * 304.8 * 304.8
                Dim isParallel As Boolean = False
                ' This is the same horizontal test as in the mould loop; it selects the projection
                ' overload and is passed on to GetAreaGraphyParam.
                If Abs(DtEle.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                            Abs(DtEle.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isParallel = True
                End If
                ' This is the same bottom-face exclusion as the mould loop, but it comes after the
                ' face's area was already added, so a skipped bottom face counts in full with
                ' nothing subtracted.
                If Not (isAddBottom OrElse Not DtEle.Equals(bottomFace)) Then
                    Continue For
                End If
                ' As in the mould loop, planar Dt faces take the 2D overlap path and all others
                ' take the 3D path.
                If TypeOf DtEle Is PlanarFace Then
                    ' When this returns False, the face's full area stays in DtArea with no
                    ' deduction.
                    If CalcGeometry3D.GetRelativeCoordinate(DtEle, waiLKBPoint0, waiLKBPoint90, _
                                waiLKBPoint180, waiLKBPoint45, waiLKBPoint135, xyzRef) Then
                        axisRtn.axisX = waiLKBPoint0           '特有
                        axisRtn.axisY = waiLKBPoint90          '特有
                        axisRtn.originPt = waiLKBPoint180      '所有
                        axisRtn.vectorX = waiLKBPoint45        '特有
                        axisRtn.vectorY = waiLKBPoint135       '特有
                        axisRtn.yRef = waiLKBOrigy       '所有
                        axisRtn.xRef = waiLKBOrigx       '所有
                        axisRtn.xyzRef = xyzRef     '所有，设置轴线标志
                        Dim areaGraphys As GraphicsWithHole() = Nothing
                        ' Horizontal Dt faces use the frame-free projection; the others use the
                        ' axisRtn frame just filled.
                        If isParallel Then
                            '改进后依据法向量，故需要增加两个，不同防止出现同一面显示一种，执行一种的BUG；即面执行取出面层，洞执行取出洞，如果面即执行取出面层和洞，洞取出洞
                            CalcTransform.TransformFaceToAreaGraphy(DtEle, areaGraphys)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(DtEle, axisRtn, areaGraphys)
                        End If
                        ' A Dt face that yields no graphics also keeps its full area in DtArea.
                        If areaGraphys Is Nothing Then
                            Continue For
                        End If
                        ' Overlap pieces are gathered with the same lists and priorities as the
                        ' mould loop. Here the resulting pieces are not split by priority: every
                        ' piece's area is subtracted.
                        For Each areaGraphy As GraphicsWithHole In areaGraphys
                            Dim lstAreaGraphy As List(Of BasicOverObjClass1) = Nothing
                            '第一个为优先级(1,2,3),第二个为实体,第三类为创建好的实体对应的Id
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZZIntersectResSolidError, _
                                               girdYZZDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZLIntersectResSolidError, _
                                               girdYZLDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZQIntersectResSolidError, _
                                                girdYZQDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZBIntersectResSolidError, _
                                                girdYZBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZYTBIntersectResSolidError, _
                                                girdYZYTBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZKTBIntersectResSolidError, _
                                                girdYZKTBDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYZLTIntersectResSolidError, _
                                                girdYZLTDifferenceResSolidError, axisRtn, 1, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdMTJIntersectResSolidError, _
                                                girdMTJIntersectResSolidSlot, axisRtn, 2, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdDLJCIntersectResSolidError, _
                                                girdDLJCIntersectResSolidSlot, axisRtn, 3, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdJSJIntersectResSolidError, _
                                                girdJSJIntersectResSolidSlot, axisRtn, 4, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdJCLIntersectResSolidError, _
                                                girdJCLIntersectResSolidSlot, axisRtn, 5, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdTXJCIntersectResSolidError, _
                                                girdTXJCIntersectResSolidSlot, axisRtn, 6, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdSBJCIntersectResSolidError, _
                                                girdSBJCIntersectResSolidSlot, axisRtn, 7, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdZMIntersectResSolidError, _
                                                girdZMIntersectResSolidSlot, axisRtn, 8, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdPoleIntersectResSolidError, _
                                                girdPoleIntersectResSolidSlot, axisRtn, 9, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdHJDIntersectResSolidError, _
                                               girdHJDIntersectResSolidSlot, axisRtn, 10, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdTWallIntersectResSolidError, _
                                                girdTWallIntersectResSolidSlot, axisRtn, 11, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdGirderIntersectResSolidError, _
                                                girdGirderIntersectResSolidSlot, axisRtn, 12, lstAreaGraphy)
                            ' As in the mould loop, Girder2 goes through the overload without a
                            ' second list.
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdGirderIntersectResSolidError2, _
                                                 axisRtn, 12, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdBoardIntersectResSolidError, _
                                               girdBoardDifferenceResSolidError, axisRtn, 13, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdTYTGIntersectResSolidError, _
                                               girdTYTGDifferenceResSolidError, axisRtn, 14, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYXIntersectResSolidError, _
                                               girdYXDifferenceResSolidError, axisRtn, 15, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdYPIntersectResSolidError, _
                                               girdYPDifferenceResSolidError, axisRtn, 16, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdLJYIntersectResSolidError, _
                                               girdLJYIntersectResSolidError1, axisRtn, 17, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdStairsIntersectResSolidError, _
                                               girdStairsIntersectResSolidError1, axisRtn, 18, lstAreaGraphy)
                            GetAreaGraphyParam(areaGraphy, DtEle, isParallel, girdStairsLandingIntersectResSolidError, _
                                               girdStairsLandingDifferenceResSolidError, axisRtn, 19, lstAreaGraphy)
                            ' A graphic with no overlapping pieces leaves DtArea at the face's
                            ' full area.
                            If lstAreaGraphy Is Nothing OrElse lstAreaGraphy.Count = 0 Then
                                Continue For
                            End If
                            ' A fresh priority-0 base wrapper is built for each graphic, exactly
                            ' as in the mould loop.
                            Dim basicOverObjClass1 As New BasicOverObjClass1
                            basicOverObjClass1.priority = 0
                            basicOverObjClass1.obj = areaGraphy
                            Dim lstBasicOverObjClass As List(Of BasicOverObjClass) = Nothing
                            ' The same resolution step as the mould loop; its pieces only reduce
                            ' DtArea.
                            GetModuleOverObj(basicOverObjClass1, lstAreaGraphy, lstBasicOverObjClass)
                            If lstBasicOverObjClass Is Nothing OrElse lstBasicOverObjClass.Count = 0 Then
                                Continue For
                            End If
                            For Each basicOverObjClassEle As BasicOverObjClass In lstBasicOverObjClass
                                ' The area is left unscaled. The 3D branch below multiplies
                                ' GetNeedSubArea back up by 10^6, so all DtArea terms share one
                                ' scale. A piece with CalcArea 2,500,000 lowers DtArea by
                                ' 2,500,000.
                                Dim area As Double = basicOverObjClassEle.obj.CalcArea
                                DtArea -= area
                                ' Dt overlaps are recorded in the same id collection as mould
                                ' overlaps, with the same guard against duplicate keys.
                                If Not col3DCheckId.Contains(basicOverObjClassEle.id.ToString) Then
                                    col3DCheckId.Add(basicOverObjClassEle.id, basicOverObjClassEle.id.ToString)
                                End If
                            Next
                        Next
                    End If
                Else
                    ' This runs only if no non-planar mould face already built the lists;
                    ' otherwise the mould loop's lists are reused as they are.
                    If isAddModel Then
                        girdYZZIntersectResSolid = GetInterSolidYZZ(girderInterElem.colInterYZZ, srcGirderSolid, allSolidError, False)
                        girdYZLIntersectResSolid = GetInterSolidYZL(girderInterElem.colInterYZL, srcGirderSolid, allSolidError, False)
                        girdYZQIntersectResSolid = GetInterSolidYZQ(girderInterElem.colInterYZQ, srcGirderSolid, allSolidError, False)
                        girdYZBIntersectResSolid = GetInterSolidYZB(girderInterElem.colInterYZB, srcGirderSolid, allSolidError, False)
                        girdYZYTBIntersectResSolid = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, srcGirderSolid, allSolidError, False)
                        girdYZKTBIntersectResSolid = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, srcGirderSolid, allSolidError, False)
                        girdYZLTIntersectResSolid = GetInterSolid(girderInterElem.colInterYZLT, srcGirderSolid, allSolidError, False)
                        girdMTJIntersectResSolid = GetInterSolid(girderInterElem.colInterMTJ, srcGirderSolid, allSolidError, False)
                        girdDLJCIntersectResSolid = GetInterSolid(girderInterElem.colInterDLJC, srcGirderSolid, allSolidError, False)
                        girdJSJIntersectResSolid = GetInterSolid(girderInterElem.colInterJSJ, srcGirderSolid, allSolidError, False)
                        girdJCLIntersectResSolid = GetInterSolid(girderInterElem.colInterJCL, srcGirderSolid, allSolidError, False)
                        girdTXJCIntersectResSolid = GetInterSolid(girderInterElem.colInterTXJC, srcGirderSolid, allSolidError, False)
                        girdSBJCIntersectResSolid = GetInterSolid(girderInterElem.colInterSBJC, srcGirderSolid, allSolidError, False)
                        girdZMIntersectResSolid = GetInterSolid(girderInterElem.colInterZM, srcGirderSolid, allSolidError, False)
                        girdPoleIntersectResSolid = GetInterSolid(girderInterElem.colInterPole, srcGirderSolid, allSolidError, False)
                        girdHJDIntersectResSolid = GetInterSolidHJD(girderInterElem.colInterHJD, srcGirderSolid, allSolidError, False)
                        girdTWallIntersectResSolid = GetInterSolid(girderInterElem.colInterTWall, srcGirderSolid, allSolidError, False)
                        girdGirderIntersectResSolid = GetInterSolid(girderInterElem.colInterGirder1, srcGirderSolid, allSolidError, False)
                        girdGirderIntersectResSolid2 = GetInterSolid(girderInterElem.colInterGirder2, srcGirderSolid, allSolidError, False)
                        girdBoardIntersectResSolid = GetInterSolid(girderInterElem.colInterBoard, srcGirderSolid, allSolidError, False)
                        girdTYTGIntersectResSolid = GetInterSolid(girderInterElem.colInterTYTG, srcGirderSolid, allSolidError, False)
                        girdYXIntersectResSolid = GetInterSolid(girderInterElem.colInterYX, srcGirderSolid, allSolidError, False)
                        girdYPIntersectResSolid = GetInterSolid(girderInterElem.colInterYP, srcGirderSolid, allSolidError, False)
                        girdLJYIntersectResSolid = GetInterSolid(girderInterElem.colInterLJY, srcGirderSolid, allSolidError, False)
                        girdStairsIntersectResSolid = GetInterSolid(girderInterElem.colInterStairs, srcGirderSolid, allSolidError, False)
                        girdStairsLandingIntersectResSolid = GetInterSolid(girderInterElem.colInterStairsLanding, srcGirderSolid, allSolidError, False)
                        isAddModel = False
                    End If
                    ' GetNeedSubArea values are on the grdRtn scale, so each is multiplied by 10^6
                    ' before subtracting; 0.3 becomes 300,000.
                    DtArea -= GetNeedSubArea(DtEle, girdYZZIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZLIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZQIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZBIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZYTBIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZKTBIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYZLTIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdMTJIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdDLJCIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdJSJIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdJCLIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdTXJCIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdSBJCIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdZMIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdPoleIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdHJDIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdTWallIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdGirderIntersectResSolid, True) * 1000 * 1000
                    ' Girder2's 3D overlap is subtracted separately from Girder1's, just as both
                    ' were added separately for the mould faces.
                    DtArea -= GetNeedSubArea(DtEle, girdGirderIntersectResSolid2, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdBoardIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdTYTGIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYXIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdYPIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdLJYIntersectResSolid, True) * 1000 * 1000
                    DtArea -= GetNeedSubArea(DtEle, girdStairsIntersectResSolid, True) * 1000 * 1000
                    ' No lower bound is applied, so the subtractions can take DtArea below this
                    ' face's added area, or below zero.
                    DtArea -= GetNeedSubArea(DtEle, girdStairsLandingIntersectResSolid, True) * 1000 * 1000
                End If
            Next
        End If
        ' This is reached only when no helper set isError. Every solid gathered in allSolidError,
        ' from both the group helpers and the 3D builds, is reported once against curEle under
        ' calcItem.
        AddErrorInfo(curEle, allSolidError, calcItem)
        ' Fields that no face or piece touched keep whatever value the new GirderModuleInfo
        ' started with.
        Return grdRtn
    End Function
End Class
