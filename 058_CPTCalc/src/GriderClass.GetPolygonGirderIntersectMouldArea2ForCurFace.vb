' Measures how much of one face of a member's generated solid is covered by neighbouring elements,
' and returns those covered areas as per-category totals in a GirderModuleInfo. The member's solid
' is built first. Each category of neighbours held in the GirderModuleInterElem is then split into
' paired Inter and Diff solid lists, and every call shares one collection of opening IDs that
' AddErrorInfo finally receives. A planar face is flattened into 2D regions in a local frame and
' overlaid with every category under a numeric priority code; GetModuleOverObj resolves the
' overlaps into pieces whose areas are summed by code. Any other face instead has GetNeedSubArea
' measure coverage from freshly gathered intersecting solids, and only the planar path returns
' contributing element IDs through col3DCheckId.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CadLib.ForCad
Imports CadLib.DwgInfo
Imports GraphicsMathLib.CalcGraphy
Imports CadLib.GraphyEnum
Imports System.Math
Imports CPTCalc.MTJClass
Imports CptLib.CalcTransform
Imports CptLib.CalcGeometry3D

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "构件模块计算"
    ''' <summary>
    ''' 功能描述：获取单个一般构件与面状体相交的工程量列表
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea2(ByVal curEle As Element, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedParallel3 As Boolean, isDedUnparallel As Boolean,
                                                     ByVal curface As Face,
                                                     ByVal girderInterElem As GirderModuleInterElem,
                                                     ByRef col3DCheckId As Collection,
                                                     calcItem As String) As GirderModuleInfo
        ' The result is returned as constructed by each early exit below, so a null face, a failed
        ' coordinate setup or a face that yields no 2D regions all reach the caller with no areas
        ' added.
        Dim girderModuleInfo As New GirderModuleInfo
        If IsNothing(curface) Then
            Return girderModuleInfo
        End If
        ' col3DCheckId is replaced rather than cleared, so whatever collection the caller passed
        ' in is dropped and only IDs from this face come back; it is filled only in the planar
        ' branch, so a non-planar face hands back an empty collection.
        col3DCheckId = New Collection
        ' The solid from CreationClass.CreateGirderSolid is the reference that every splitting and
        ' gathering call below tests neighbours against.
        Dim curSolid As Solid

        '生成一般构件的实体
        curSolid = CreationClass.CreateGirderSolid(curEle)
        ' This single collection is passed to every GetInterAndDiff* and GetInterSolid* call and
        ' then to AddErrorInfo, so each call receives the IDs already recorded by the calls before
        ' it.
        Dim colCurEleOpeningCheckID As New Collection '记录当前实体中已经被判断过的洞口ID
        ' Each neighbour category gets a pair of lists that one GetInterAndDiff* call below fills
        ' together; the pair is later handed to GetAreaGraphyParam in Diff, Inter order.
        Dim listInterYZZSolid As New List(Of SolidInfo)
        Dim listDiffYZZSolid As New List(Of SolidInfo)
        Dim listInterYZLSolid As New List(Of SolidInfo)
        Dim listDiffYZLSolid As New List(Of SolidInfo)
        Dim listInterYZQSolid As New List(Of SolidInfo)
        Dim listDiffYZQSolid As New List(Of SolidInfo)
        Dim listInterYZBSolid As New List(Of SolidInfo)
        Dim listDiffYZBSolid As New List(Of SolidInfo)
        Dim listInterYZYTBSolid As New List(Of SolidInfo)
        Dim listDiffYZYTBSolid As New List(Of SolidInfo)
        Dim listInterYZKTBSolid As New List(Of SolidInfo)
        Dim listDiffYZKTBSolid As New List(Of SolidInfo)
        Dim listInterYZLTSolid As New List(Of SolidInfo)
        Dim listDiffYZLTSolid As New List(Of SolidInfo)
        Dim listInterMTJSolid As New List(Of SolidInfo)
        Dim listDiffMTJSolid As New List(Of SolidInfo)
        Dim listInterDLJCSolid As New List(Of SolidInfo)
        Dim listDiffDLJCSolid As New List(Of SolidInfo)
        Dim listInterJSJSolid As New List(Of SolidInfo)
        Dim listDiffJSJSolid As New List(Of SolidInfo)
        Dim listInterJCLSolid As New List(Of SolidInfo)
        Dim listDiffJCLSolid As New List(Of SolidInfo)
        Dim listInterTXJCSolid As New List(Of SolidInfo)
        Dim listDiffTXJCSolid As New List(Of SolidInfo)
        Dim listInterSBJCSolid As New List(Of SolidInfo)
        Dim listDiffSBJCSolid As New List(Of SolidInfo)
        Dim listInterZMSolid As New List(Of SolidInfo)
        Dim listDiffZMSolid As New List(Of SolidInfo)
        Dim listInterPoleSolid As New List(Of SolidInfo)
        Dim listDiffPoleSolid As New List(Of SolidInfo)
        Dim listInterHJDSolid As New List(Of SolidInfo)
        Dim listDiffHJDSolid As New List(Of SolidInfo)
        Dim listInterTWallSolid As New List(Of SolidInfo)
        Dim listDiffTWallSolid As New List(Of SolidInfo)
        Dim listInterGirderSolid As New List(Of SolidInfo)
        Dim listDiffGirderSolid As New List(Of SolidInfo)
        Dim listInterGirder2Solid As New List(Of SolidInfo)
        Dim listDiffGirder2Solid As New List(Of SolidInfo)

        Dim listInterBoardSolid As New List(Of SolidInfo)
        Dim listDiffBoardSolid As New List(Of SolidInfo)
        Dim listInterTYTGSolid As New List(Of SolidInfo)
        Dim listDiffTYTGSolid As New List(Of SolidInfo)
        Dim listInterYXSolid As New List(Of SolidInfo)
        Dim listDiffYXSolid As New List(Of SolidInfo)
        Dim listInterYPSolid As New List(Of SolidInfo)
        Dim listDiffYPSolid As New List(Of SolidInfo)
        Dim listInterLJYSolid As New List(Of SolidInfo)
        Dim listDiffLJYSolid As New List(Of SolidInfo)
        Dim listInterStairsSolid As New List(Of SolidInfo)
        Dim listDiffStairsSolid As New List(Of SolidInfo)
        Dim listInterStairsLandingSolid As New List(Of SolidInfo)
        Dim listDiffStairsLandingSolid As New List(Of SolidInfo)
        '获取与原始构件有相交关系的实体
        GetInterAndDiffSolidYZZ(curSolid, girderInterElem.colInterYZZ, listInterYZZSolid, listDiffYZZSolid, colCurEleOpeningCheckID, False)
        ' Order matters only through the shared opening collection, which each call receives
        ' already filled by the calls above it; the first six categories use dedicated splitting
        ' routines and the rest share GetInterAndDiffSolid.
        GetInterAndDiffSolidYZL(curSolid, girderInterElem.colInterYZL, listInterYZLSolid, listDiffYZLSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolidYZQ(curSolid, girderInterElem.colInterYZQ, listInterYZQSolid, listDiffYZQSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolidYZB(curSolid, girderInterElem.colInterYZB, listInterYZBSolid, listDiffYZBSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolidYZYTB(curSolid, girderInterElem.colInterYZYTB, listInterYZYTBSolid, listDiffYZYTBSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolidYZKTB(curSolid, girderInterElem.colInterYZKTB, listInterYZKTBSolid, listDiffYZKTBSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterYZLT, listInterYZLTSolid, listDiffYZLTSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterMTJ, listInterMTJSolid, listDiffMTJSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterDLJC, listInterDLJCSolid, listDiffDLJCSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterJSJ, listInterJSJSolid, listDiffJSJSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterJCL, listInterJCLSolid, listDiffJCLSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterTXJC, listInterTXJCSolid, listDiffTXJCSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterSBJC, listInterSBJCSolid, listDiffSBJCSolid, colCurEleOpeningCheckID, False)

        GetInterAndDiffSolid(curSolid, girderInterElem.colInterZM, listInterZMSolid, listDiffZMSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterPole, listInterPoleSolid, listDiffPoleSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterHJD, listInterHJDSolid, listDiffHJDSolid, colCurEleOpeningCheckID, False)

        ' Walls are the only category whose split takes the four isDedParallel/isDedUnparallel
        ' flags; the non-planar branch regathers walls with plain GetInterSolid, so these flags
        ' influence planar faces only.
        GetInterAndDiffSolid1(curSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, listInterTWallSolid, listDiffTWallSolid, colCurEleOpeningCheckID, False)
        ' The two girder collections are split separately but are scored under the same priority
        ' 12 and added to the same total later.
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterGirder1, listInterGirderSolid, listDiffGirderSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterGirder2, listInterGirder2Solid, listDiffGirder2Solid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterBoard, listInterBoardSolid, listDiffBoardSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterTYTG, listInterTYTGSolid, listDiffTYTGSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterYX, listInterYXSolid, listDiffYXSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterYP, listInterYPSolid, listDiffYPSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterLJY, listInterLJYSolid, listDiffLJYSolid, colCurEleOpeningCheckID, False)
        ' Stairs use their own splitting routine, while stair landings use the general one.
        GetInterAndDiffSolidStair(curSolid, girderInterElem.colInterStairs, listInterStairsSolid, listDiffStairsSolid, colCurEleOpeningCheckID, False)
        GetInterAndDiffSolid(curSolid, girderInterElem.colInterStairsLanding, listInterStairsLandingSolid, listDiffStairsLandingSolid, colCurEleOpeningCheckID, False)

        ' The origin, axes and direction vectors start as Nothing and are filled only by
        ' GetRelativeCoordinate on the planar path.
        Dim Origin, VectorX, VectorY As XYZ, lX, lY As Line
        lX = Nothing : lY = Nothing : Origin = Nothing : VectorX = Nothing : VectorY = Nothing
        ' yRef and xRef are never changed from 0; they are only copied into axisInformation.
        Dim yRef As Double = 0
        Dim xRef As Double = 0
        ' xyzRef starts from EleRoomJZY, is passed to GetRelativeCoordinate and is then stored in
        ' axisInformation.
        Dim xyzRef As String = EleRoomJZY
        Dim axisInformation As New AxisInformation '坐标系信息
        ' firstFolg is set True here and nothing changes it before the non-planar branch tests it,
        ' so that branch always regathers the intersecting solids.
        Dim firstFolg As Boolean = True
        Dim faceNormalIsZ As Boolean = False '当前面的法线方向是否平行于Z轴
        ' The normal is sampled only at the (0.5, 0.5) point of the face's parameter space. For
        ' example, a normal of (0, 0, -1) gives |-1 - (-1)| = 0 and sets faceNormalIsZ, while a
        ' vertical face with normal (1, 0, 0) gives |0 - 1| = 1 and leaves it False.
        If Math.Abs(curface.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
           Math.Abs(curface.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then '处理法线方向平行于Z轴的面
            faceNormalIsZ = True
        End If
        ' Only planar faces go through the 2D overlay below; cylindrical and other face types fall
        ' to the Else branch.
        If TypeOf curface Is PlanarFace Then '平面   
            ' If no local frame can be built for the face, the method returns before AddErrorInfo
            ' runs, so no warnings are added for this member on this face.
            If GetRelativeCoordinate(curface, lX, lY, Origin, VectorX, VectorY, xyzRef) = False Then
                Return girderModuleInfo
            End If
            ' axisInformation bundles the local frame so that TransformFaceToAreaGraphy and every
            ' GetAreaGraphyParam call work in the same coordinates.
            axisInformation.axisX = lX
            axisInformation.axisY = lY
            axisInformation.originPt = Origin
            axisInformation.vectorX = VectorX
            axisInformation.vectorY = VectorY
            axisInformation.yRef = yRef
            axisInformation.xRef = xRef
            axisInformation.xyzRef = xyzRef
            '获取当前的playnarface转为区域组
            Dim arrGraphy() As GraphicsWithHole = Nothing '二维图形组
            ' A horizontal face is converted with the overload that takes no frame, using its plan
            ' x and y directly; any other planar face is projected through axisInformation, which
            ' is still passed to GetAreaGraphyParam in both cases.
            If faceNormalIsZ = True Then
                TransformFaceToAreaGraphy(curface, arrGraphy) '平面面x和y
            Else
                TransformFaceToAreaGraphy(curface, axisInformation, arrGraphy)
            End If
            ' This early return also skips AddErrorInfo.
            If arrGraphy Is Nothing Then Return girderModuleInfo
            ' Each region of the face, holes included, is overlaid and scored on its own, and its
            ' areas are added into the same GirderModuleInfo totals.
            For Each curAreaGraphy As GraphicsWithHole In arrGraphy
                ' tmpInfoList starts as Nothing for each region, and the same variable is handed
                ' to every GetAreaGraphyParam call below, so the overlay input for a region is
                ' gathered from all categories together.
                Dim tmpInfoList As List(Of BasicOverObjClass1) = Nothing
                '柱体YZZ
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZZSolid, listInterYZZSolid, axisInformation, 1, tmpInfoList)
                ' The first seven categories, from YZZ through YZLT, all share priority code 1, so
                ' code alone cannot tell their pieces apart; the Case 1 branch below separates
                ' them by the class name of each piece's element.
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZLSolid, listInterYZLSolid, axisInformation, 1, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZQSolid, listInterYZQSolid, axisInformation, 1, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZBSolid, listInterYZBSolid, axisInformation, 1, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZYTBSolid, listInterYZYTBSolid, axisInformation, 1, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZKTBSolid, listInterYZKTBSolid, axisInformation, 1, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYZLTSolid, listInterYZLTSolid, axisInformation, 1, tmpInfoList)
                ' From here each category has its own code from 2 to 19, except the two girder
                ' lists that both use 12; the code given here decides which total a piece is added
                ' to in the Select Case below.
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffMTJSolid, listInterMTJSolid, axisInformation, 2, tmpInfoList)

                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffDLJCSolid, listInterDLJCSolid, axisInformation, 3, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffJSJSolid, listInterJSJSolid, axisInformation, 4, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffJCLSolid, listInterJCLSolid, axisInformation, 5, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffTXJCSolid, listInterTXJCSolid, axisInformation, 6, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffSBJCSolid, listInterSBJCSolid, axisInformation, 7, tmpInfoList)

                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffZMSolid, listInterZMSolid, axisInformation, 8, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffPoleSolid, listInterPoleSolid, axisInformation, 9, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffHJDSolid, listInterHJDSolid, axisInformation, 10, tmpInfoList)

                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffTWallSolid, listInterTWallSolid, axisInformation, 11, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffGirderSolid, listInterGirderSolid, axisInformation, 12, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffGirder2Solid, listInterGirder2Solid, axisInformation, 12, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffBoardSolid, listInterBoardSolid, axisInformation, 13, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffTYTGSolid, listInterTYTGSolid, axisInformation, 14, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYXSolid, listInterYXSolid, axisInformation, 15, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffYPSolid, listInterYPSolid, axisInformation, 16, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffLJYSolid, listInterLJYSolid, axisInformation, 17, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffStairsSolid, listInterStairsSolid, axisInformation, 18, tmpInfoList)
                GetAreaGraphyParam(curAreaGraphy, curface, faceNormalIsZ, listDiffStairsLandingSolid, listInterStairsLandingSolid, axisInformation, 19, tmpInfoList)
                ' A face piece that no neighbour touches is skipped; the next piece is still read.
                If tmpInfoList Is Nothing OrElse tmpInfoList.Count = 0 Then
                    Continue For
                End If
                ' The region itself goes in as the base object with priority 0, a code no
                ' neighbour uses, and GetModuleOverObj resolves it against tmpInfoList into the
                ' pieces returned in pProcessList.
                Dim tmpObjClass As New BasicOverObjClass1
                tmpObjClass.priority = 0
                tmpObjClass.obj = curAreaGraphy
                Dim pProcessList As List(Of BasicOverObjClass) = Nothing
                GetModuleOverObj(tmpObjClass, tmpInfoList, pProcessList)
                ' A region whose overlay yields no pieces adds no area and no IDs.
                If pProcessList Is Nothing OrElse pProcessList.Count = 0 Then
                    Continue For
                End If

                For Each tmp As BasicOverObjClass In pProcessList
                    ' CalcArea is divided by 1,000 twice; for example, a piece with CalcArea
                    ' 2,500,000 adds 2.5 to its total.
                    Dim tmpArea As Double = tmp.obj.CalcArea() / 1000.0 / 1000.0
                    ' Any priority outside 1 to 19, including the base region's 0, matches no Case
                    ' and adds nothing.
                    Select Case tmp.priority
                        Case 1
                            ' For code 1 the total is chosen from the component class name of the
                            ' element whose ID the piece carries, looked up through m_doc; a name
                            ' that matches none of the constants below adds nothing.
                            Dim tmpParentName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmp.id)), m_doc)
                            ' The total depends on the element's class name, not on which of the
                            ' seven code-1 collections held the element, so a piece is credited by
                            ' its class alone.
                            If tmpParentName = kjg Then
                                girderModuleInfo.interYZLModule += tmpArea
                            ElseIf tmpParentName = kzz1 OrElse
                    tmpParentName = kzz2 Then
                                girderModuleInfo.interYZQModule += tmpArea
                            ElseIf tmpParentName = kNEQ Then
                                girderModuleInfo.interYZNEQModule += tmpArea
                            ElseIf tmpParentName = kQTZP Then
                                girderModuleInfo.interYZBModule += tmpArea
                            ElseIf tmpParentName = kKTL Then
                                girderModuleInfo.interYZYTBModule += tmpArea
                            ElseIf tmpParentName = kYLP Then
                                girderModuleInfo.interYZKTBModule += tmpArea
                            ElseIf tmpParentName = kgz Then
                                girderModuleInfo.interYZZModule += tmpArea
                            ElseIf tmpParentName = kLT Then
                                girderModuleInfo.interYZLTModule += tmpArea
                            End If
                        ' Codes 2 to 19 each map to one total, with 12 carrying both girder lists.
                        Case 2
                            girderModuleInfo.interMTJModule += tmpArea
                        Case 3
                            girderModuleInfo.interDLJCModule += tmpArea
                        Case 4
                            girderModuleInfo.interJSJModule += tmpArea
                        Case 5
                            girderModuleInfo.interJCLModule += tmpArea
                        Case 6
                            girderModuleInfo.interTXJCModule += tmpArea
                        Case 7
                            girderModuleInfo.interSBJCModule += tmpArea
                        Case 8
                            girderModuleInfo.interZMModule += tmpArea
                        Case 9
                            girderModuleInfo.interPoleModule += tmpArea
                        Case 10
                            girderModuleInfo.interHJDModule += tmpArea
                        Case 11
                            girderModuleInfo.interTWallModule += tmpArea
                        Case 12
                            girderModuleInfo.interGirderModule += tmpArea
                        Case 13
                            girderModuleInfo.interBoardModule += tmpArea
                        Case 14
                            girderModuleInfo.interTYTGModule += tmpArea
                        Case 15
                            girderModuleInfo.interYXModule += tmpArea
                        Case 16
                            girderModuleInfo.interYPModule += tmpArea
                        Case 17
                            girderModuleInfo.interLJYModule += tmpArea
                        Case 18
                            girderModuleInfo.interStairsModule += tmpArea
                        Case 19
                            girderModuleInfo.interStairsLandingModule += tmpArea
                    End Select
                    ' Each contributing element ID is added only once, keyed by its string form;
                    ' Collection.Add throws on an existing key, which is why the Contains check
                    ' comes first.
                    If col3DCheckId.Contains(tmp.id.ToString) = False Then
                        col3DCheckId.Add(tmp.id, tmp.id.ToString)
                    End If
                Next

            Next

        Else '其他面，如圆弧面等
            ' Because firstFolg is still True, this block runs for every non-planar face and
            ' replaces each Inter list with a fresh GetInterSolid* result for the member's solid;
            ' the Diff lists from the first pass are not read in this branch.
            If firstFolg = True Then
                ' The opening collection passed here is the same one already filled during the
                ' first pass, so these calls receive every ID recorded there.
                listInterYZZSolid = GetInterSolidYZZ(girderInterElem.colInterYZZ, curSolid, colCurEleOpeningCheckID, False)
                listInterYZLSolid = GetInterSolidYZL(girderInterElem.colInterYZL, curSolid, colCurEleOpeningCheckID, False)
                listInterYZQSolid = GetInterSolidYZQ(girderInterElem.colInterYZQ, curSolid, colCurEleOpeningCheckID, False)
                listInterYZBSolid = GetInterSolidYZB(girderInterElem.colInterYZB, curSolid, colCurEleOpeningCheckID, False)
                listInterYZYTBSolid = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, curSolid, colCurEleOpeningCheckID, False)
                listInterYZKTBSolid = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, curSolid, colCurEleOpeningCheckID, False)
                listInterYZLTSolid = GetInterSolid(girderInterElem.colInterYZLT, curSolid, colCurEleOpeningCheckID, False)
                listInterMTJSolid = GetInterSolid(girderInterElem.colInterMTJ, curSolid, colCurEleOpeningCheckID, False)
                listInterDLJCSolid = GetInterSolid(girderInterElem.colInterDLJC, curSolid, colCurEleOpeningCheckID, False)

                listInterJSJSolid = GetInterSolid(girderInterElem.colInterJSJ, curSolid, colCurEleOpeningCheckID, False)
                listInterJCLSolid = GetInterSolid(girderInterElem.colInterJCL, curSolid, colCurEleOpeningCheckID, False)
                listInterTXJCSolid = GetInterSolid(girderInterElem.colInterTXJC, curSolid, colCurEleOpeningCheckID, False)
                listInterSBJCSolid = GetInterSolid(girderInterElem.colInterSBJC, curSolid, colCurEleOpeningCheckID, False)

                listInterZMSolid = GetInterSolid(girderInterElem.colInterZM, curSolid, colCurEleOpeningCheckID, False)
                listInterPoleSolid = GetInterSolid(girderInterElem.colInterPole, curSolid, colCurEleOpeningCheckID, False)
                ' HJD uses its own gathering routine here, whereas the first pass split it with
                ' the general routine.
                listInterHJDSolid = GetInterSolidHJD(girderInterElem.colInterHJD, curSolid, colCurEleOpeningCheckID, False)

                listInterTWallSolid = GetInterSolid(girderInterElem.colInterTWall, curSolid, colCurEleOpeningCheckID, False)
                listInterGirderSolid = GetInterSolid(girderInterElem.colInterGirder1, curSolid, colCurEleOpeningCheckID, False)
                listInterGirder2Solid = GetInterSolid(girderInterElem.colInterGirder2, curSolid, colCurEleOpeningCheckID, False)
                listInterBoardSolid = GetInterSolid(girderInterElem.colInterBoard, curSolid, colCurEleOpeningCheckID, False)
                listInterTYTGSolid = GetInterSolid(girderInterElem.colInterTYTG, curSolid, colCurEleOpeningCheckID, False)
                listInterYXSolid = GetInterSolid(girderInterElem.colInterYX, curSolid, colCurEleOpeningCheckID, False)
                listInterYPSolid = GetInterSolid(girderInterElem.colInterYP, curSolid, colCurEleOpeningCheckID, False)

                listInterLJYSolid = GetInterSolid(girderInterElem.colInterLJY, curSolid, colCurEleOpeningCheckID, False)
                listInterStairsSolid = GetInterSolid(girderInterElem.colInterStairs, curSolid, colCurEleOpeningCheckID, False)
                listInterStairsLandingSolid = GetInterSolid(girderInterElem.colInterStairsLanding, curSolid, colCurEleOpeningCheckID, False)

                firstFolg = False
            End If
            ' GetNeedSubArea measures each list's coverage of the face directly, always with True.
            ' Results are added by list rather than by class name, so code-1 categories are
            ' credited by the collection that held them, and interYZNEQModule receives nothing in
            ' this branch.
            girderModuleInfo.interYZZModule += GetNeedSubArea(curface, listInterYZZSolid, True)
            girderModuleInfo.interYZLModule += GetNeedSubArea(curface, listInterYZLSolid, True)

            girderModuleInfo.interYZQModule += GetNeedSubArea(curface, listInterYZQSolid, True)
            girderModuleInfo.interYZBModule += GetNeedSubArea(curface, listInterYZBSolid, True)
            girderModuleInfo.interYZYTBModule += GetNeedSubArea(curface, listInterYZYTBSolid, True)
            girderModuleInfo.interYZKTBModule += GetNeedSubArea(curface, listInterYZKTBSolid, True)
            girderModuleInfo.interYZLTModule += GetNeedSubArea(curface, listInterYZLTSolid, True)
            girderModuleInfo.interMTJModule += GetNeedSubArea(curface, listInterMTJSolid, True)
            girderModuleInfo.interDLJCModule += GetNeedSubArea(curface, listInterDLJCSolid, True)
            girderModuleInfo.interJSJModule += GetNeedSubArea(curface, listInterJSJSolid, True)
            girderModuleInfo.interJCLModule += GetNeedSubArea(curface, listInterJCLSolid, True)
            girderModuleInfo.interTXJCModule += GetNeedSubArea(curface, listInterTXJCSolid, True)
            girderModuleInfo.interSBJCModule += GetNeedSubArea(curface, listInterSBJCSolid, True)

            girderModuleInfo.interZMModule += GetNeedSubArea(curface, listInterZMSolid, True)
            girderModuleInfo.interPoleModule += GetNeedSubArea(curface, listInterPoleSolid, True)
            girderModuleInfo.interHJDModule += GetNeedSubArea(curface, listInterHJDSolid, True)
            girderModuleInfo.interTWallModule += GetNeedSubArea(curface, listInterTWallSolid, True)
            ' Both girder lists add into interGirderModule, matching the shared code 12 of the
            ' planar branch; unlike the planar path, no division by 1,000,000 is applied here.
            girderModuleInfo.interGirderModule += GetNeedSubArea(curface, listInterGirderSolid, True)
            girderModuleInfo.interGirderModule += GetNeedSubArea(curface, listInterGirder2Solid, True)
            girderModuleInfo.interBoardModule += GetNeedSubArea(curface, listInterBoardSolid, True)
            girderModuleInfo.interTYTGModule += GetNeedSubArea(curface, listInterTYTGSolid, True)
            girderModuleInfo.interYXModule += GetNeedSubArea(curface, listInterYXSolid, True)
            girderModuleInfo.interYPModule += GetNeedSubArea(curface, listInterYPSolid, True)
            girderModuleInfo.interLJYModule += GetNeedSubArea(curface, listInterLJYSolid, True)
            girderModuleInfo.interStairsModule += GetNeedSubArea(curface, listInterStairsSolid, True)
            girderModuleInfo.interStairsLandingModule += GetNeedSubArea(curface, listInterStairsLandingSolid, True)
        End If
        '添加警示信息
        AddErrorInfo(curEle, colCurEleOpeningCheckID, calcItem)

        ' Reaching this line means AddErrorInfo has already run with the shared opening collection
        ' and calcItem, for either branch; only the early returns above skip it.
        Return girderModuleInfo
    End Function

#End Region

End Class
