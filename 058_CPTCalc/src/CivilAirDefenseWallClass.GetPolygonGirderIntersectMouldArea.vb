' Works out how much of a girder's formwork (mould) face area is covered by neighbouring elements,
' and adds it per element category into a GirderModuleInfo. The girder solid is first split
' against each category's intersecting elements into intersect and difference solid lists, and
' every split shares one error collection. Planar faces are then turned into 2D polygons. Each
' category's overlap is tagged with a priority code from 1 to 18, and GetModuleOverObj returns
' pieces whose priority picks the field that receives their area. Non-planar faces instead measure
' intersect solids directly with GetNeedSubArea. Ids of contributing elements go into the caller's
' col3DCheckId, and collected errors are recorded last.
Imports LockClass
Imports Func
Imports System.Windows.Forms
Imports CommonLib
Imports CommonLib.CurrencyClass
Imports CommonLib.CalcGeometry3D
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib.CalcGeometry2D
Imports ReportCommonLib
Imports CadLib.TransFunc
Imports System.Math
Imports System.Runtime.InteropServices
Imports TJReportData
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports CptLib

Partial Public Class CivilAirDefenseWallClass

    Inherits BaseGraphy

#Region "扣减模板计算中的两个子函数（一个扣减实体）"

    ''' <summary>
    ''' The isDedParallel flags only affect how the T-wall solids are split. isAddBottom and isAddDT
    ''' decide whether the bottom face and the DT faces are measured. col3DCheckId is filled in
    ''' place, and calcItem labels the recorded errors. Every area field starts from the defaults of
    ''' a new GirderModuleInfo and only ever grows by +=.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea(ByVal girderinfo As GirderCalcInfo, ByVal isDedParallel1 As Boolean,
                                                        ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean,
                                                        ByVal isDedUnparallel As Boolean, ByVal girderInterElem As GirderModuleInterElem,
                                                        ByVal holeSolid As Solid, ByVal wallSideFace As Face, ByVal isAddBottom As Boolean,
                                                        ByVal isAddDT As Boolean, ByRef col3DCheckId As Collection, ByVal calcItem As String) As GirderModuleInfo
        ' Returned as it is, with no deductions, when there are no faces to measure.
        Dim outGirderModuleInfo As New GirderModuleInfo
        Dim mouldFaceArray As New List(Of Face)
        ' The regular mould faces are always candidates; a null or empty list simply contributes
        ' nothing.
        If girderinfo.mouldFace IsNot Nothing AndAlso girderinfo.mouldFace.Count > 0 Then
            mouldFaceArray.AddRange(girderinfo.mouldFace)
        End If
        ' DT faces join the candidate list only when the caller asks for them through isAddDT.
        If isAddDT AndAlso girderinfo.DTFace IsNot Nothing AndAlso girderinfo.DTFace.Count > 0 Then
            mouldFaceArray.AddRange(girderinfo.DTFace)
        End If

        ' The bottom face is a single Face rather than a list, so it is added with Add, and only
        ' when isAddBottom is set.
        If isAddBottom AndAlso girderinfo.bottomFace IsNot Nothing Then
            mouldFaceArray.Add(girderinfo.bottomFace)
        End If
        ' With no candidate faces, no solid splitting is done at all and every deduction stays at
        ' its initial value.
        If mouldFaceArray.Count = 0 Then Return outGirderModuleInfo

        Dim girSolid As Solid = girderinfo.solid

        Dim curCheckID As New Collection

        ' This one collection is passed to every split below and to the non-planar intersections,
        ' then handed to AddErrorInfo at the end. Clash numbers from all categories therefore end
        ' up in a single record.
        Dim allCurInterErrorInfo As New Collection '梁墙扣减碰撞编号记录

        '结构层
        Dim interarr_mtj As New List(Of SolidInfo), diffarr_mtj As New List(Of SolidInfo), inter_MTJ_SolidArr As New List(Of SolidInfo)
        ' Each call of this pattern fills an intersect list and a difference list for one
        ' category. The planar-face loop later passes both lists to GetAreaGraphyParam.
        Call GetInterSolid(girSolid, girderInterElem.colInterMTJ, interarr_mtj, diffarr_mtj, allCurInterErrorInfo, False)

        Dim interarr_dljc As New List(Of SolidInfo), diffarr_dljc As New List(Of SolidInfo), inter_DLJC_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterDLJC, interarr_dljc, diffarr_dljc, allCurInterErrorInfo, False)

        Dim interarr_jsj As New List(Of SolidInfo), diffarr_jsj As New List(Of SolidInfo), inter_JSJ_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterJSJ, interarr_jsj, diffarr_jsj, allCurInterErrorInfo, False)

        Dim interarr_jcl As New List(Of SolidInfo), diffarr_jcl As New List(Of SolidInfo), inter_JCL_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterJCL, interarr_jcl, diffarr_jcl, allCurInterErrorInfo, False)

        Dim interarr_txjc As New List(Of SolidInfo), diffarr_txjc As New List(Of SolidInfo), inter_TXJC_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterTXJC, interarr_txjc, diffarr_txjc, allCurInterErrorInfo, False)

        Dim interarr_sbjc As New List(Of SolidInfo), diffarr_sbjc As New List(Of SolidInfo), inter_SBJC_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterSBJC, interarr_sbjc, diffarr_sbjc, allCurInterErrorInfo, False)

        Dim interarr_zm As New List(Of SolidInfo), diffarr_zm As New List(Of SolidInfo), inter_ZM_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterZM, interarr_zm, diffarr_zm, allCurInterErrorInfo, False)

        Dim interarr_pole As New List(Of SolidInfo), diffarr_pole As New List(Of SolidInfo), inter_Pole_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterPole, interarr_pole, diffarr_pole, allCurInterErrorInfo, False)

        Dim intercol_rfqpole As New Collection, diffcol_rfqpole As New Collection, inter_RFQPole_SolidArr As New List(Of SolidInfo)
        ' Round-section poles go through their own splitter and fill Collections rather than
        ' Lists. They are still handed to GetAreaGraphyParam in the same argument slots.
        Call GetInterSolidLFQPole(girSolid, girderInterElem.colInterRFQPole, intercol_rfqpole, diffcol_rfqpole, allCurInterErrorInfo, False)

        Dim interarr_hjd As New List(Of SolidInfo), diffarr_hjd As New List(Of SolidInfo), inter_HJD_SolidArr As New List(Of SolidInfo)
        Call GetInterSolid(girSolid, girderInterElem.colInterHJD, interarr_hjd, diffarr_hjd, allCurInterErrorInfo, False)

        Dim interarr_twall As New List(Of SolidInfo), diffarr_twall As New List(Of SolidInfo), inter_TWall_SolidArr As New List(Of SolidInfo)
        Dim interarr_hole As New List(Of SolidInfo), diffarr_hole As New List(Of SolidInfo)
        ' Unlike the other categories, T-walls are split using the girder's line, its width and
        ' the four deduction flags, so parallel and non-parallel walls can be treated differently.
        Call GetInterWallSolid(girSolid, girderinfo.lineObj, girderinfo.width, isDedParallel1, isDedParallel2, isDedParallel3,
                               isDedUnparallel, girderInterElem.colInterTWall, interarr_twall, diffarr_twall,
                               allCurInterErrorInfo, False)
        ' The hole solid is split here for every girder. It is only used later on faces that are
        ' perpendicular to the wall side face.
        Call GetInterAndDiffSolid(girSolid, holeSolid, interarr_hole, diffarr_hole, allCurInterErrorInfo, False)

        Dim interarr_girder1 As New List(Of SolidInfo), diffarr_girder1 As New List(Of SolidInfo), inter_Girder1_SolidArr As New List(Of SolidInfo)
        Dim interarr_girder2 As New List(Of SolidInfo), diffarr_girder2 As New List(Of SolidInfo), inter_Girder2_SolidArr As New List(Of SolidInfo)
        ' The two extra girder categories are split only for sub-girders. Otherwise their lists
        ' stay empty and the priority-11 passes in the face loop add nothing.
        If girderinfo.isSubGirder Then
            Call GetInterSolid(girSolid, girderinfo.colInterGirder1, interarr_girder1, diffarr_girder1,
                               allCurInterErrorInfo, False)
            Call GetInterAndDiffSolid(girSolid, girderinfo.colInterGirder2, interarr_girder2, diffarr_girder2,
                                      allCurInterErrorInfo, False)
        End If

        '建筑层
        Dim interarr_board As New List(Of SolidInfo), diffarr_board As New List(Of SolidInfo), inter_board_SolidArr As New List(Of SolidInfo)
        ' From this point the categories are architectural layers. They all use
        ' GetInterAndDiffSolid and take the priority codes 12 to 18 in the face loop.
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterBoard, interarr_board, diffarr_board, allCurInterErrorInfo, False)

        Dim interarr_tytg As New List(Of SolidInfo), diffarr_tytg As New List(Of SolidInfo), inter_tytg_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterTYTG, interarr_tytg, diffarr_tytg, allCurInterErrorInfo, False)

        Dim interarr_yx As New List(Of SolidInfo), diffarr_yx As New List(Of SolidInfo), inter_yx_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterYX, interarr_yx, diffarr_yx, allCurInterErrorInfo, False)

        Dim interarr_yp As New List(Of SolidInfo), diffarr_yp As New List(Of SolidInfo), inter_yp_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterYP, interarr_yp, diffarr_yp, allCurInterErrorInfo, False)

        Dim interarr_ljy As New List(Of SolidInfo), diffarr_ljy As New List(Of SolidInfo), inter_ljy_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterLJY, interarr_ljy, diffarr_ljy, allCurInterErrorInfo, False)

        Dim interarr_stairs As New List(Of SolidInfo), diffarr_stairs As New List(Of SolidInfo), inter_stairs_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterStairs, interarr_stairs, diffarr_stairs, allCurInterErrorInfo, False)

        Dim interarr_stairslanding As New List(Of SolidInfo), diffarr_stairslanding As New List(Of SolidInfo), inter_stairslanding_SolidArr As New List(Of SolidInfo)
        Call GetInterAndDiffSolid(girSolid, girderInterElem.colInterStairsLanding, interarr_stairslanding, diffarr_stairslanding,
                                  allCurInterErrorInfo, False)

        ' These locals receive the local coordinate frame of each planar face from
        ' GetRelativeCoordinate. They are declared outside the loop, so they are overwritten on
        ' every face.
        Dim areaxaxis As Line = Nothing
        Dim areayaxis As Line = Nothing
        Dim areaoriginpt As XYZ = Nothing
        Dim areavectorx As XYZ = Nothing
        Dim areavectory As XYZ = Nothing
        Dim areaxref As Double = 0
        Dim areayref As Double = 0
        ' The reference label comes from a resource string and is passed into
        ' GetRelativeCoordinate, which may update it.
        Dim areaxyzref As String = Pub.ResString("L17_6834")

        ' A single AxisInformation is reused for every face. It is refilled before each
        ' vertical-face projection.
        Dim axis As New MTJClass.AxisInformation '2017-06-19
        ' Guards the lazy, one-time build of the intersect solids that are used only for
        ' non-planar faces.
        Dim ismtjremove As Boolean = True

        ' Faces equal to girderinfo.bottomFace are skipped unless isAddBottom is set.
        For Each tFace As Face In mouldFaceArray
            Dim isHorFace As Boolean = False
            ' The normal is sampled at the face's parametric centre (0.5, 0.5). A Z component
            ' within PRECISION of +1 or -1 marks the face as horizontal, whether it faces up or
            ' down.
            If Abs(tFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(tFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then isHorFace = True

            '如果没有扣减到底面则直接开始计算扣减
            If isAddBottom OrElse Not tFace.Equals(girderinfo.bottomFace) Then
                ' Planar faces are measured by 2D polygon overlap. Every other face type takes the
                ' Else branch, which measures solids directly.
                If TypeOf (tFace) Is PlanarFace Then
                    ' If no local frame can be built for the face, it contributes nothing and the
                    ' loop moves on.
                    If CalcGeometry3D.GetRelativeCoordinate(tFace, areaxaxis, areayaxis, areaoriginpt, areavectorx, areavectory, areaxyzref) = True Then
                        axis.axisX = areaxaxis
                        axis.axisY = areayaxis
                        axis.originPt = areaoriginpt
                        axis.vectorX = areavectorx
                        axis.vectorY = areavectory
                        ' xRef and yRef stay at 0 because nothing in this method ever changes
                        ' areaxref or areayref.
                        axis.yRef = areayref
                        axis.xRef = areaxref
                        axis.xyzRef = areaxyzref

                        Dim graphyArray() As GraphicsWithHole = Nothing

                        ' Horizontal faces are projected without the axis. Vertical or sloped
                        ' planar faces are projected into the face's own X/Y frame, so their
                        ' polygons keep their true shape.
                        If isHorFace Then
                            CalcTransform.TransformFaceToAreaGraphy(tFace, graphyArray)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(tFace, axis, graphyArray)
                        End If

                        ' A face can yield several polygons with holes. Each one is measured on
                        ' its own, and its areas are summed into the same fields.
                        If Not graphyArray Is Nothing Then

                            For Each polyWithHole As GraphicsWithHole In graphyArray
                                ' Every GetAreaGraphyParam call below appends this category's
                                ' overlap pieces to this list, tagged with the priority code
                                ' passed in. Nothing is appended for a category that does not
                                ' touch the polygon.
                                Dim tBasicOverObjArr As List(Of BasicOverObjClass1) = Nothing

                                '结构层构件
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_mtj, interarr_mtj, axis, 1,
                                                        tBasicOverObjArr)
                                ' The codes passed here match the Case numbers in the Select
                                ' below. If a code is changed, the matching Case must change with
                                ' it, or the area is dropped or booked to the wrong field.
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_dljc, interarr_dljc, axis, 2,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_jsj, interarr_jsj, axis, 3,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_jcl, interarr_jcl, axis, 4,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_txjc, interarr_txjc, axis,
                                                        5, tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_sbjc, interarr_sbjc, axis, 6,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_zm, interarr_zm, axis, 7,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_pole, interarr_pole, axis, 8,
                                                        tBasicOverObjArr)
                                ' Round-section poles reuse code 8, so their area is added to
                                ' interPoleModule together with ordinary poles.
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffcol_rfqpole, intercol_rfqpole, axis, 8,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_hjd, interarr_hjd, axis, 9,
                                                        tBasicOverObjArr)
                                ' T-walls take code 10. The hole overlap below also uses code 10,
                                ' so both count toward interTWallModule.
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_twall, interarr_twall, axis, 10,
                                                        tBasicOverObjArr)

                                ' The dot product of two unit normals is below PRECISION only when
                                ' the normals are about 90 degrees apart. So the hole only counts
                                ' on faces perpendicular to the wall side face, and never when
                                ' wallSideFace is Nothing.
                                If wallSideFace IsNot Nothing AndAlso
                                    Abs(tFace.ComputeNormal(New UV(0.5, 0.5)).DotProduct(
                                        wallSideFace.ComputeNormal(New UV(0.5, 0.5)))) < PRECISION Then
                                    Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_hole, interarr_hole, axis, 10,
                                                            tBasicOverObjArr)
                                End If

                                ' Both extra girder categories share code 11 and add into
                                ' interGirderModule.
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_girder1, interarr_girder1,
                                                        axis, 11,
                                                        tBasicOverObjArr)
                                ' Only the bottom face uses the intersect part of the second
                                ' girder category. Other faces call the overload that takes just
                                ' the difference list.
                                If tFace.Equals(girderinfo.bottomFace) Then
                                    Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_girder2, interarr_girder2, axis, 11,
                                                            tBasicOverObjArr)
                                Else
                                    Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_girder2, axis, 11,
                                                            tBasicOverObjArr)
                                End If

                                '建筑层构件
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_board, interarr_board, axis,
                                                        12, tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_tytg, interarr_tytg, axis, 13,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_yx, interarr_yx, axis, 14,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_yp, interarr_yp, axis, 15,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_ljy, interarr_ljy, axis, 16,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_stairs, interarr_stairs, axis, 17,
                                                        tBasicOverObjArr)
                                Call GetAreaGraphyParam(polyWithHole, tFace, isHorFace, diffarr_stairslanding, interarr_stairslanding,
                                                        axis, 18,
                                                        tBasicOverObjArr)

                                ' A polygon that no category touches is skipped before the overlap
                                ' resolution runs.
                                If tBasicOverObjArr Is Nothing OrElse tBasicOverObjArr.Count = 0 Then Continue For

                                Dim tBasicOverObjClass1 As New BasicOverObjClass1
                                ' The girder's own polygon goes in with priority 0. No Case
                                ' handles 0, so any output piece tagged 0 would add no area.
                                tBasicOverObjClass1.priority = 0
                                tBasicOverObjClass1.obj = polyWithHole

                                Dim outArr As List(Of BasicOverObjClass) = Nothing
                                ' GetModuleOverObj works out, from the girder polygon and the
                                ' tagged pieces, which parts of the polygon are covered. It
                                ' returns them as pieces that each carry a priority and an element
                                ' id.
                                Call GetModuleOverObj(tBasicOverObjClass1, tBasicOverObjArr, outArr)

                                ' No covered pieces means nothing to deduct and no ids to record
                                ' for this polygon.
                                If outArr Is Nothing OrElse outArr.Count = 0 Then Continue For

                                For Each gir_BasicOverObj As BasicOverObjClass In outArr
                                    ' The polygon area is divided by 1000 twice. For example, a
                                    ' CalcArea of 2,500,000 adds 2.5 to the chosen field.
                                    Dim tarea As Double = gir_BasicOverObj.obj.CalcArea / 1000 / 1000

                                    ' The priority picks the target field. Codes 1 to 11 are
                                    ' structural categories and 12 to 18 architectural ones, with
                                    ' 8, 10 and 11 each shared by two sources.
                                    Select Case gir_BasicOverObj.priority
                                        Case 1
                                            outGirderModuleInfo.interMTJModule += tarea
                                        Case 2
                                            outGirderModuleInfo.interDLJCModule += tarea
                                        Case 3
                                            outGirderModuleInfo.interJSJModule += tarea
                                        Case 4
                                            outGirderModuleInfo.interJCLModule += tarea
                                        Case 5
                                            outGirderModuleInfo.interTXJCModule += tarea
                                        Case 6
                                            outGirderModuleInfo.interSBJCModule += tarea
                                        Case 7
                                            outGirderModuleInfo.interZMModule += tarea
                                        ' Reached by both the ordinary pole and the round-section
                                        ' pole passes.
                                        Case 8
                                            outGirderModuleInfo.interPoleModule += tarea
                                        Case 9
                                            outGirderModuleInfo.interHJDModule += tarea
                                        ' Reached by both the T-wall and the hole passes.
                                        Case 10
                                            outGirderModuleInfo.interTWallModule += tarea
                                        Case 11
                                            outGirderModuleInfo.interGirderModule += tarea
                                        Case 12
                                            outGirderModuleInfo.interBoardModule += tarea
                                        Case 13
                                            outGirderModuleInfo.interTYTGModule += tarea
                                        Case 14
                                            outGirderModuleInfo.interYXModule += tarea
                                        Case 15
                                            outGirderModuleInfo.interYPModule += tarea
                                        Case 16
                                            outGirderModuleInfo.interLJYModule += tarea
                                        Case 17
                                            outGirderModuleInfo.interStairsModule += tarea
                                        Case 18
                                            outGirderModuleInfo.interStairsLandingModule += tarea
                                    End Select

                                    ' Collection.Add throws when a key already exists, so the
                                    ' Contains check keeps each id once even when it appears on
                                    ' several faces or polygons.
                                    If Not col3DCheckId.Contains(gir_BasicOverObj.id.ToString) Then
                                        col3DCheckId.Add(gir_BasicOverObj.id, gir_BasicOverObj.id.ToString)
                                    End If

                                Next
                            Next
                        End If
                    End If

                Else
                    ' The intersect solids do not depend on the face, so they are built on the
                    ' first non-planar face and reused for the rest. The flag is cleared below.
                    If ismtjremove Then
                        inter_MTJ_SolidArr = GetInterSolid(girderInterElem.colInterMTJ, girSolid, allCurInterErrorInfo, False)
                        inter_DLJC_SolidArr = GetInterSolid(girderInterElem.colInterDLJC, girSolid, allCurInterErrorInfo, False)
                        inter_JSJ_SolidArr = GetInterSolid(girderInterElem.colInterJSJ, girSolid, allCurInterErrorInfo, False)
                        inter_JCL_SolidArr = GetInterSolid(girderInterElem.colInterJCL, girSolid, allCurInterErrorInfo, False)
                        inter_TXJC_SolidArr = GetInterSolid(girderInterElem.colInterTXJC, girSolid, allCurInterErrorInfo, False)
                        inter_SBJC_SolidArr = GetInterSolid(girderInterElem.colInterSBJC, girSolid, allCurInterErrorInfo, False)
                        inter_ZM_SolidArr = GetInterSolid(girderInterElem.colInterZM, girSolid, allCurInterErrorInfo, False)
                        inter_Pole_SolidArr = GetInterSolid(girderInterElem.colInterPole, girSolid, allCurInterErrorInfo, False)
                        ' Round-section poles use their own intersect helper, which returns a list
                        ' just like the others.
                        inter_RFQPole_SolidArr = GetInterSolidRFQPole(girderInterElem.colInterRFQPole, girSolid,
                                                                      allCurInterErrorInfo, False)

                        inter_HJD_SolidArr = GetInterSolid(girderInterElem.colInterHJD, girSolid, allCurInterErrorInfo, False)
                        ' This path takes T-walls from girderinfo.colInterTwall1, not from
                        ' girderInterElem.colInterTWall as the planar path does.
                        inter_TWall_SolidArr = GetInterSolid(girderinfo.colInterTwall1, girSolid, allCurInterErrorInfo, False)
                        ' The isSubGirder check is not applied on this path; both extra girder
                        ' collections are always intersected.
                        inter_Girder1_SolidArr = GetInterSolid(girderinfo.colInterGirder1, girSolid, allCurInterErrorInfo, False)
                        inter_Girder2_SolidArr = GetInterSolid(girderinfo.colInterGirder2, girSolid, allCurInterErrorInfo, False)

                        inter_board_SolidArr = GetInterSolid(girderInterElem.colInterBoard, girSolid, allCurInterErrorInfo, False)
                        inter_tytg_SolidArr = GetInterSolid(girderInterElem.colInterTYTG, girSolid, allCurInterErrorInfo, False)
                        inter_yx_SolidArr = GetInterSolid(girderInterElem.colInterYX, girSolid, allCurInterErrorInfo, False)
                        inter_yp_SolidArr = GetInterSolid(girderInterElem.colInterYP, girSolid, allCurInterErrorInfo, False)
                        inter_ljy_SolidArr = GetInterSolid(girderInterElem.colInterLJY, girSolid, allCurInterErrorInfo, False)
                        inter_stairs_SolidArr = GetInterSolid(girderInterElem.colInterStairs, girSolid, allCurInterErrorInfo, False)
                        inter_stairslanding_SolidArr = GetInterSolid(girderInterElem.colInterStairsLanding, girSolid,
                                                                     allCurInterErrorInfo, False)
                        ' Cleared only after every list is built, so later non-planar faces reuse
                        ' the same results.
                        ismtjremove = False
                    End If
                    ' GetNeedSubArea measures directly how much of this face each intersect solid
                    ' covers. It does not resolve overlaps by priority, so two categories covering
                    ' the same spot are both counted.
                    outGirderModuleInfo.interMTJModule += GetNeedSubArea(tFace, inter_MTJ_SolidArr, True)
                    outGirderModuleInfo.interDLJCModule += GetNeedSubArea(tFace, inter_DLJC_SolidArr, True)
                    outGirderModuleInfo.interJSJModule += GetNeedSubArea(tFace, inter_JSJ_SolidArr, True)
                    outGirderModuleInfo.interJCLModule += GetNeedSubArea(tFace, inter_JCL_SolidArr, True)
                    outGirderModuleInfo.interTXJCModule += GetNeedSubArea(tFace, inter_TXJC_SolidArr, True)
                    outGirderModuleInfo.interSBJCModule += GetNeedSubArea(tFace, inter_SBJC_SolidArr, True)
                    outGirderModuleInfo.interZMModule += GetNeedSubArea(tFace, inter_ZM_SolidArr, True)
                    outGirderModuleInfo.interPoleModule += GetNeedSubArea(tFace, inter_Pole_SolidArr, True)
                    ' Round-section poles add into the same pole field as ordinary poles, just as
                    ' they do on the planar path.
                    outGirderModuleInfo.interPoleModule += GetNeedSubArea(tFace, inter_RFQPole_SolidArr, True)
                    outGirderModuleInfo.interHJDModule += GetNeedSubArea(tFace, inter_HJD_SolidArr, True)
                    outGirderModuleInfo.interTWallModule += GetNeedSubArea(tFace, inter_TWall_SolidArr, True)
                    outGirderModuleInfo.interGirderModule += GetNeedSubArea(tFace, inter_Girder1_SolidArr, True)
                    ' Both extra girder collections add into the one girder field.
                    outGirderModuleInfo.interGirderModule += GetNeedSubArea(tFace, inter_Girder2_SolidArr, True)

                    outGirderModuleInfo.interBoardModule += GetNeedSubArea(tFace, inter_board_SolidArr, True)
                    outGirderModuleInfo.interTYTGModule += GetNeedSubArea(tFace, inter_tytg_SolidArr, True)
                    outGirderModuleInfo.interYXModule += GetNeedSubArea(tFace, inter_yx_SolidArr, True)
                    outGirderModuleInfo.interYPModule += GetNeedSubArea(tFace, inter_yp_SolidArr, True)
                    outGirderModuleInfo.interLJYModule += GetNeedSubArea(tFace, inter_ljy_SolidArr, True)
                    outGirderModuleInfo.interStairsModule += GetNeedSubArea(tFace, inter_stairs_SolidArr, True)
                    outGirderModuleInfo.interStairsLandingModule += GetNeedSubArea(tFace, inter_stairslanding_SolidArr, True)
                End If
            End If


        Next
        ' Every clash error collected from the splits and intersections is written out once, under
        ' calcItem, for the element held in curEle.
        Call AddErrorInfo(curEle, allCurInterErrorInfo, calcItem)
        ' Faces that were skipped, failed to project or had no overlap add nothing, so the result
        ' can have every field at its initial value.
        Return outGirderModuleInfo

    End Function



#End Region


End Class
