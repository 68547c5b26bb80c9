' Works out, for one girder element, how much of its mould face area is covered by each kind of
' intersecting neighbour, and returns the totals in a GirderModuleInfo. The girder solid is built
' first and matched against every neighbour collection in girderInterElem, giving a Solid and a
' Diff list per group. Each planar mould face is then flattened into 2D outline graphics. Their
' overlaps with those lists are resolved by priority and summed into the field for the matching
' group. Non-planar faces use 3D intersection solids instead, computed once on first need and
' shared with the later pass. When isAddDt is set, the same overlap removal is applied to the
' faces derived from leftPf and rightPf, reducing the ByRef DtArea, and any errors gathered along
' the way are reported at the end.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Windows
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' bottomFace is skipped in both passes unless isAddBottom is True. col3DCheckId is replaced
    ''' with a fresh Collection, so ids from an earlier call are not kept. DtArea is only added to
    ''' and subtracted from, never reset, so the caller's starting value carries into the result.
    ''' The four isDedParallel/isDedUnparallel flags reach only the planar-face TWall grouping, and
    ''' calcItem is used only in the final error report.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea2(curEle As Element, isDedParallel1 As Boolean, isDedParallel2 As Boolean,
                                                        isDedParallel3 As Boolean, isDedUnparallel As Boolean, isAddDt As Boolean, mouldFace As Collection,
                                                        girderInterElem As GirderModuleInterElem, isAddBottom As Boolean, bottomFace As Face, ByRef DtArea As Double, ByRef col3DCheckId As Collection, calcItem As String) As GirderModuleInfo
        ' Every area field starts at its default of zero, so a group with no overlap contributes
        ' nothing to the result.
        Dim moduleInfo As New GirderModuleInfo
        ' A null or empty face collection returns the zero result at once. This happens before
        ' col3DCheckId is replaced, before any solid is built and without calling AddErrorInfo,
        ' and DtArea is left untouched.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            Return moduleInfo
        End If
        col3DCheckId = New Collection
        ' The girder's own solid is the common operand for every intersection below; all groups
        ' are measured against this one solid.
        Dim GirderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
        Dim allOverElem As New Collection
        ' ErrorRebar is passed to every intersection helper in this method and is handed, with
        ' calcItem, to AddErrorInfo at the end, so it gathers whatever those helpers record for
        ' the whole call.
        Dim ErrorRebar As New Collection
        '获取YZZ的重叠部分
        Dim YZZInter, YZZSolid, YZZDiff As List(Of SolidInfo)
        ' Each group keeps three lists. The Solid and Diff lists are filled right away and feed
        ' the planar-face 2D overlap checks. The Inter list stays empty until a non-planar face is
        ' met and the 3D intersections are computed.
        YZZInter = New List(Of SolidInfo)
        YZZSolid = New List(Of SolidInfo)
        YZZDiff = New List(Of SolidInfo)
        ' The group helpers all take the same argument order: girder solid, neighbour collection,
        ' Solid output, Diff output, error collection and False.
        GetInterAndDiffSolidYZZ(GirderSolid, girderInterElem.colInterYZZ, YZZSolid, YZZDiff, ErrorRebar, False)
        '获取YZL的重叠部分
        Dim YZLInter, YZLSolid, YZLDiff As List(Of SolidInfo)
        YZLInter = New List(Of SolidInfo)
        YZLSolid = New List(Of SolidInfo)
        YZLDiff = New List(Of SolidInfo)
        GetInterAndDiffSolidYZL(GirderSolid, girderInterElem.colInterYZL, YZLSolid, YZLDiff, ErrorRebar, False)
        '获取YZQ的重叠部分
        Dim YZQInter, YZQSolid, YZQDiff As List(Of SolidInfo)
        YZQInter = New List(Of SolidInfo)
        YZQSolid = New List(Of SolidInfo)
        YZQDiff = New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(GirderSolid, girderInterElem.colInterYZQ, YZQSolid, YZQDiff, ErrorRebar, False)
        '获取YZB的重叠部分
        Dim YZBInter, YZBSolid, YZBDiff As List(Of SolidInfo)
        YZBInter = New List(Of SolidInfo)
        YZBSolid = New List(Of SolidInfo)
        YZBDiff = New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(GirderSolid, girderInterElem.colInterYZB, YZBSolid, YZBDiff, ErrorRebar, False)
        '获取YZYTB的重叠部分
        Dim YZYTBInter, YZYTBSolid, YZYTBDiff As List(Of SolidInfo)
        YZYTBInter = New List(Of SolidInfo)
        YZYTBSolid = New List(Of SolidInfo)
        YZYTBDiff = New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(GirderSolid, girderInterElem.colInterYZYTB, YZYTBSolid, YZYTBDiff, ErrorRebar, False)
        '获取YZKTB的重叠部分
        Dim YZKTBInter, YZKTBSolid, YZKTBDiff As List(Of SolidInfo)
        YZKTBInter = New List(Of SolidInfo)
        YZKTBSolid = New List(Of SolidInfo)
        YZKTBDiff = New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(GirderSolid, girderInterElem.colInterYZKTB, YZKTBSolid, YZKTBDiff, ErrorRebar, False)
        '获取YZLT的重叠部分
        Dim YZLTInter, YZLTSolid, YZLTDiff As List(Of SolidInfo)
        YZLTInter = New List(Of SolidInfo)
        YZLTSolid = New List(Of SolidInfo)
        YZLTDiff = New List(Of SolidInfo)
        ' YZLT is the one YZ-prefixed group handled by the general GetInterAndDiffSolid rather
        ' than a helper of its own, and its Inter list later comes from plain GetInterSolid.
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterYZLT, YZLTSolid, YZLTDiff, ErrorRebar, False)
        '获取MTJ重叠部分
        Dim MTJInter, MTJSolid, MTJDiff As List(Of SolidInfo)
        MTJInter = New List(Of SolidInfo)
        MTJSolid = New List(Of SolidInfo)
        MTJDiff = New List(Of SolidInfo)
        ' MTJ, DLJC, JSJ, JCL, TXJC, SBJC, ZM, Pole and Girder1 all fill their Solid and Diff
        ' lists through GetInterSolid; only their priority numbers below tell them apart once the
        ' overlaps are merged.
        GetInterSolid(GirderSolid, girderInterElem.colInterMTJ, MTJSolid, MTJDiff, ErrorRebar, False)
        '获取DLJC重叠部分
        Dim DLJCInter, DLJCSolid, DLJCDiff As List(Of SolidInfo)
        DLJCInter = New List(Of SolidInfo)
        DLJCSolid = New List(Of SolidInfo)
        DLJCDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterDLJC, DLJCSolid, DLJCDiff, ErrorRebar, False)

        '获取JSJ交接处的重叠部分,直接删除
        Dim JSJInter, JSJSolid, JSJDiff As List(Of SolidInfo)
        JSJInter = New List(Of SolidInfo)
        JSJSolid = New List(Of SolidInfo)
        JSJDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterJSJ, JSJSolid, JSJDiff, ErrorRebar, False)

        '获取JCL交接处的重叠部分,直接删除
        Dim JCLInter, JCLSolid, JCLDiff As List(Of SolidInfo)
        JCLInter = New List(Of SolidInfo)
        JCLSolid = New List(Of SolidInfo)
        JCLDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterJCL, JCLSolid, JCLDiff, ErrorRebar, False)

        '获取TXJC交接处的重叠部分,直接删除
        Dim TXJCInter, TXJCSolid, TXJCDiff As List(Of SolidInfo)
        TXJCInter = New List(Of SolidInfo)
        TXJCSolid = New List(Of SolidInfo)
        TXJCDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterTXJC, TXJCSolid, TXJCDiff, ErrorRebar, False)
        '获取SBJC交接处的重叠部分,直接删除
        Dim SBJCInter, SBJCSolid, SBJCDiff As List(Of SolidInfo)
        SBJCInter = New List(Of SolidInfo)
        SBJCSolid = New List(Of SolidInfo)
        SBJCDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterSBJC, SBJCSolid, SBJCDiff, ErrorRebar, False)

        '获取ZM的重叠部分
        Dim ZMInter, ZMSolid, ZMDiff As List(Of SolidInfo)
        ZMInter = New List(Of SolidInfo)
        ZMSolid = New List(Of SolidInfo)
        ZMDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterZM, ZMSolid, ZMDiff, ErrorRebar, False)
        '获取Pole的重叠部分
        Dim PoleInter, PoleSolid, PoleDiff As List(Of SolidInfo)
        PoleInter = New List(Of SolidInfo)
        PoleSolid = New List(Of SolidInfo)
        PoleDiff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterPole, PoleSolid, PoleDiff, ErrorRebar, False)
        '获取HJD的重叠部分
        Dim HJDInter, HJDSolid, HJDDiff As List(Of SolidInfo)
        HJDInter = New List(Of SolidInfo)
        HJDSolid = New List(Of SolidInfo)
        HJDDiff = New List(Of SolidInfo)
        ' HJD has its own helper here, and also its own helper in the Inter pass, unlike the other
        ' non-YZ groups.
        GetInterSolidHJD(GirderSolid, girderInterElem.colInterHJD, HJDSolid, HJDDiff, ErrorRebar, False)
        '获取TWall的重叠部分
        Dim TWInter, TWSolid, TWDiff As List(Of SolidInfo)
        TWInter = New List(Of SolidInfo)
        TWSolid = New List(Of SolidInfo)
        TWDiff = New List(Of SolidInfo)
        ' TWall is the only group whose Solid and Diff lists depend on the parallel flags;
        ' changing those flags alters only the TWall solids and therefore only interTWallModule on
        ' planar faces.
        GetInterAndDiffSolid1(GirderSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, TWSolid, TWDiff, ErrorRebar, False)
        '获取Girder1的重叠部分
        Dim Girder1Inter, Girder1Solid, Girder1Diff As List(Of SolidInfo)
        Girder1Inter = New List(Of SolidInfo)
        Girder1Solid = New List(Of SolidInfo)
        Girder1Diff = New List(Of SolidInfo)
        GetInterSolid(GirderSolid, girderInterElem.colInterGirder1, Girder1Solid, Girder1Diff, ErrorRebar, False)

        '获取Girder2的重叠部分
        Dim Girder2Inter, Girder2Solid, Girder2Diff As List(Of SolidInfo)
        Girder2Inter = New List(Of SolidInfo)
        Girder2Solid = New List(Of SolidInfo)
        Girder2Diff = New List(Of SolidInfo)
        ' Girder2 goes through GetInterAndDiffSolid while Girder1 uses GetInterSolid, yet both
        ' later add into the same interGirderModule field.
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterGirder2, Girder2Solid, Girder2Diff, ErrorRebar, False)
        '获取Board的重叠部分
        Dim BoardInter, BoardSolid, BoardDiff As List(Of SolidInfo)
        BoardInter = New List(Of SolidInfo)
        BoardSolid = New List(Of SolidInfo)
        BoardDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterBoard, BoardSolid, BoardDiff, ErrorRebar, False)
        '获取TYTG的重叠部分
        Dim TYTGInter, TYTGSolid, TYTGDiff As List(Of SolidInfo)
        TYTGInter = New List(Of SolidInfo)
        TYTGSolid = New List(Of SolidInfo)
        TYTGDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterTYTG, TYTGSolid, TYTGDiff, ErrorRebar, False)
        '获取YX的重叠部分
        Dim YXInter, YXSolid, YXDiff As List(Of SolidInfo)
        YXInter = New List(Of SolidInfo)
        YXSolid = New List(Of SolidInfo)
        YXDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterYX, YXSolid, YXDiff, ErrorRebar, False)
        '获取YP的重叠部分
        Dim YPInter, YPSolid, YPDiff As List(Of SolidInfo)
        YPInter = New List(Of SolidInfo)
        YPSolid = New List(Of SolidInfo)
        YPDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterYP, YPSolid, YPDiff, ErrorRebar, False)
        '计算LJY模板
        Dim LJYInter, LJYSolid, LJYDiff As List(Of SolidInfo)
        LJYInter = New List(Of SolidInfo)
        LJYSolid = New List(Of SolidInfo)
        LJYDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterLJY, LJYSolid, LJYDiff, ErrorRebar, False)
        ' 计算楼梯模板
        Dim StairsInter, StairsSolid, StairsDiff As List(Of SolidInfo)
        StairsInter = New List(Of SolidInfo)
        StairsSolid = New List(Of SolidInfo)
        StairsDiff = New List(Of SolidInfo)
        ' Stairs use a dedicated helper for their Solid and Diff lists, but plain GetInterSolid
        ' for their Inter list.
        GetInterAndDiffSolidStair(GirderSolid, girderInterElem.colInterStairs, StairsSolid, StairsDiff, ErrorRebar, False)
        '计算楼梯平台部分
        Dim StairsLandingInter, StairsLandingSolid, StairsLandingDiff As List(Of SolidInfo)
        StairsLandingInter = New List(Of SolidInfo)
        StairsLandingSolid = New List(Of SolidInfo)
        StairsLandingDiff = New List(Of SolidInfo)
        GetInterAndDiffSolid(GirderSolid, girderInterElem.colInterStairsLanding, StairsLandingSolid, StairsLandingDiff, ErrorRebar, False)
        ' These hold the local frame returned by GetRelativeCoordinate for the current planar
        ' face; they are reused from face to face and rewritten on each call.
        Dim ptTempX As Autodesk.Revit.DB.Line = Nothing
        Dim ptTempY As Autodesk.Revit.DB.Line = Nothing
        Dim relativeOri As XYZ = Nothing
        Dim relativeX As XYZ = Nothing
        Dim relativeY As XYZ = Nothing
        ' Neither distance changes anywhere in this method, so axisInfo.xRef and axisInfo.yRef are
        ' always 0.
        Dim relativeXDistance As Double = 0
        Dim relativeYDistance As Double = 0
        ' Passed with every planar face to GetRelativeCoordinate and stored in axisInfo.xyzRef
        ' alongside the frame.
        Dim XyzRefPtStr As String = "-10000,-10000,-10000"
        ' One AxisInformation instance serves every face in both passes; each planar face that
        ' gets a frame rewrites all eight fields before use, so nothing carries over from the
        ' previous face.
        Dim axisInfo As New MTJClass.AxisInformation
        ' Guards the 26 Inter computations so they run at most once per call, on the first
        ' non-planar face of either pass; both passes then read the same Inter lists.
        Dim isNeedCalc = True
        '对每一个面组成的模板进行求交集
        For Each mould1Face As Face In mouldFace
            ' The flag selects which TransformFaceToAreaGraphy overload flattens the face.
            Dim isYZFace As Boolean = False
            ' A face counts as horizontal when the Z of its normal, sampled at UV (0.5, 0.5), is
            ' within PRECISION of +1 or -1. For example, a normal of (0, 0, -1) gives |-1 + 1| =
            ' 0, so a downward face sets the flag. A wall face with Z = 0 gives 1 and does not.
            If Math.Abs(mould1Face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(mould1Face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isYZFace = True
            End If
            ' Face.Equals compares each face with bottomFace. When isAddBottom is False the
            ' matching face is skipped entirely, so neither its outline nor its overlaps are
            ' counted.
            If Not isAddBottom Then
                '不输出底面
                If mould1Face.Equals(bottomFace) = True Then
                    Continue For
                End If
            End If
            ' Planar faces take the 2D outline route; every other face type goes to the 3D branch
            ' below.
            If TypeOf mould1Face Is PlanarFace Then
                '模板为平面
                If CalcGeometry3D.GetRelativeCoordinate(mould1Face, ptTempX, ptTempY, relativeOri, relativeX, relativeY,
                XyzRefPtStr) = True Then
                    ' Reached only when GetRelativeCoordinate returns True. On False the planar
                    ' face contributes nothing and is not sent to the 3D branch either.
                    axisInfo.axisX = ptTempX
                    axisInfo.axisY = ptTempY
                    axisInfo.originPt = relativeOri
                    axisInfo.vectorX = relativeX
                    axisInfo.vectorY = relativeY
                    axisInfo.yRef = relativeYDistance
                    axisInfo.xRef = relativeXDistance
                    axisInfo.xyzRef = XyzRefPtStr
                    ' Horizontal faces use the overload without axisInfo, and others are projected
                    ' through the frame just stored. Either overload may leave tempGraphy as
                    ' Nothing, which the next check guards.
                    Dim tempGraphy() As GraphicsWithHole = Nothing
                    If isYZFace Then
                        CalcTransform.TransformFaceToAreaGraphy(mould1Face, tempGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(mould1Face, axisInfo, tempGraphy)
                    End If
                    Dim overlapObjInfo As List(Of BasicOverObjClass1)
                    If tempGraphy IsNot Nothing Then
                        ' A face may yield several outline graphics, and each one is checked
                        ' against all groups on its own.
                        For Each checkGraph As GraphicsWithHole In tempGraphy
                            ' overlapObjInfo is reset per graphic, so overlaps are collected and
                            ' resolved separately for each graphic. Each call below adds the
                            ' candidates of one group, tagged with the priority number passed in.
                            overlapObjInfo = Nothing
                            ' The priority number passed here later selects the result field in
                            ' the Select Case. All seven YZ-prefixed groups share 1, the remaining
                            ' groups use 2 to 19, and Girder1 and Girder2 both use 12.
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZZDiff, YZZSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZLDiff, YZLSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZQDiff, YZQSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZBDiff, YZBSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZYTBDiff, YZYTBSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZKTBDiff, YZKTBSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YZLTDiff, YZLTSolid, axisInfo, 1, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, MTJDiff, MTJSolid, axisInfo, 2, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, DLJCDiff, DLJCSolid, axisInfo, 3, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, JSJDiff, JSJSolid, axisInfo, 4, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, JCLDiff, JCLSolid, axisInfo, 5, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, TXJCDiff, TXJCSolid, axisInfo, 6, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, SBJCDiff, SBJCSolid, axisInfo, 7, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, ZMDiff, ZMSolid, axisInfo, 8, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, PoleDiff, PoleSolid, axisInfo, 9, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, HJDDiff, HJDSolid, axisInfo, 10, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, TWDiff, TWSolid, axisInfo, 11, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, Girder1Diff, Girder1Solid, axisInfo, 12, overlapObjInfo)
                            ' The Girder2 call passes only its Diff list and not Girder2Solid, so
                            ' it goes to a different GetAreaGraphyParam overload from the other
                            ' groups.
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, Girder2Diff, axisInfo, 12, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, BoardDiff, BoardSolid, axisInfo, 13, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, TYTGDiff, TYTGSolid, axisInfo, 14, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YXDiff, YXSolid, axisInfo, 15, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, YPDiff, YPSolid, axisInfo, 16, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, LJYDiff, LJYSolid, axisInfo, 17, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, StairsDiff, StairsSolid, axisInfo, 18, overlapObjInfo)
                            GetAreaGraphyParam(checkGraph, mould1Face, isYZFace, StairsLandingDiff, StairsLandingSolid, axisInfo, 19, overlapObjInfo)
                            ' A graphic that no group overlaps is skipped, and nothing is added to
                            ' moduleInfo or col3DCheckId for it.
                            If overlapObjInfo Is Nothing OrElse overlapObjInfo.Count = 0 Then
                                Continue For
                            End If
                            ' The outline itself is passed as the base object with priority 0,
                            ' numerically below every group's 1 to 19. Each item GetModuleOverObj
                            ' puts in resultOverInfo carries an obj with CalcArea, a priority and
                            ' an element id, which the loop below reads.
                            Dim basicInfo1 As New BasicOverObjClass1
                            basicInfo1.priority = 0
                            basicInfo1.obj = checkGraph
                            Dim resultOverInfo As List(Of BasicOverObjClass)
                            resultOverInfo = Nothing
                            GetModuleOverObj(basicInfo1, overlapObjInfo, resultOverInfo)
                            ' An empty or null resultOverInfo adds nothing for this graphic.
                            If resultOverInfo IsNot Nothing AndAlso resultOverInfo.Count <> 0 Then
                                For Each addAllOverObj As BasicOverObjClass In resultOverInfo
                                    ' The overlap area is divided by 1000 twice, so an overlap
                                    ' whose CalcArea is 2,500,000 adds 2.5 to the group's field.
                                    Dim checkArea As Double = addAllOverObj.obj.CalcArea / 1000.0# / 1000.0#
                                    Dim otherPropertyNum As Integer = addAllOverObj.priority
                                    Dim elementName = ""
                                    ' The priority decides which field gets the area. A priority
                                    ' outside 1 to 19 matches no Case and its area is dropped,
                                    ' though its id is still recorded below.
                                    Select Case otherPropertyNum
                                        Case 1
                                            ' Priority 1 is shared by the YZ-prefixed groups, so
                                            ' the group is recovered from the component class name
                                            ' of the element with this id in PubModule.m_doc. Only
                                            ' the exact strings compared below add area; any other
                                            ' name adds nothing.
                                            elementName = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(addAllOverObj.id)), PubModule.m_doc, "")
                                            If elementName = "YZL-8F者" Then
                                                moduleInfo.interYZLModule += checkArea
                                            ElseIf elementName = "YZQ-25F七" OrElse elementName = "YZQ-25F七堡" Then
                                                moduleInfo.interYZQModule += checkArea
                                            ElseIf elementName = "YZNEQ-外開口(左側)" Then
                                                moduleInfo.interYZNEQModule += checkArea
                                            ElseIf elementName = "YZB-45" Then
                                                moduleInfo.interYZBModule += checkArea
                                            ElseIf elementName = "YZYTB-15F一室" Then
                                                moduleInfo.interYZYTBModule += checkArea
                                            ElseIf elementName = "YZKTB-15F一字" Then
                                                moduleInfo.interYZKTBModule += checkArea
                                            ElseIf elementName = "YZZ-15F者" Then
                                                moduleInfo.interYZZModule += checkArea
                                            ElseIf elementName = "YZLT-25F六" Then
                                                moduleInfo.interYZLTModule += checkArea
                                            End If
                                        Case 2
                                            ' Cases 2 to 19 each feed one field, except that 12
                                            ' collects both girder groups.
                                            moduleInfo.interMTJModule += checkArea
                                        Case 3
                                            moduleInfo.interDLJCModule += checkArea
                                        Case 4
                                            moduleInfo.interJSJModule += checkArea
                                        Case 5
                                            moduleInfo.interJCLModule += checkArea
                                        Case 6
                                            moduleInfo.interTXJCModule += checkArea
                                        Case 7
                                            moduleInfo.interSBJCModule += checkArea
                                        Case 8
                                            moduleInfo.interZMModule += checkArea
                                        Case 9
                                            moduleInfo.interPoleModule += checkArea
                                        Case 10
                                            moduleInfo.interHJDModule += checkArea
                                        Case 11
                                            moduleInfo.interTWallModule += checkArea
                                        Case 12
                                            ' Girder1 and Girder2 overlaps land here together
                                            ' because both were tagged with priority 12.
                                            moduleInfo.interGirderModule += checkArea
                                        Case 13
                                            moduleInfo.interBoardModule += checkArea
                                        Case 14
                                            moduleInfo.interTYTGModule += checkArea
                                        Case 15
                                            moduleInfo.interYXModule += checkArea
                                        Case 16
                                            moduleInfo.interYPModule += checkArea
                                        Case 17
                                            moduleInfo.interLJYModule += checkArea
                                        Case 18
                                            moduleInfo.interStairsModule += checkArea
                                        Case 19
                                            moduleInfo.interStairsLandingModule += checkArea
                                    End Select
                                    ' VB Collection.Add throws on a duplicate key, so the id's
                                    ' string form is checked first. An element overlapping several
                                    ' faces or graphics is therefore listed once, keyed by that
                                    ' string with the numeric id as value.
                                    If Not col3DCheckId.Contains(addAllOverObj.id.ToString) Then
                                        col3DCheckId.Add(addAllOverObj.id, addAllOverObj.id.ToString)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Else
                '不是平面
                If isNeedCalc Then
                    ' Runs once, on the first non-planar face in either loop, replacing the empty
                    ' Inter lists made at the start. These helpers take the neighbour collection
                    ' first and the girder solid second, the reverse of the helpers above.
                    YZZInter = GetInterSolidYZZ(girderInterElem.colInterYZZ, GirderSolid, ErrorRebar, False)
                    YZLInter = GetInterSolidYZL(girderInterElem.colInterYZL, GirderSolid, ErrorRebar, False)
                    YZQInter = GetInterSolidYZQ(girderInterElem.colInterYZQ, GirderSolid, ErrorRebar, False)
                    YZBInter = GetInterSolidYZB(girderInterElem.colInterYZB, GirderSolid, ErrorRebar, False)
                    YZYTBInter = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, GirderSolid, ErrorRebar, False)
                    YZKTBInter = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, GirderSolid, ErrorRebar, False)
                    YZLTInter = GetInterSolid(girderInterElem.colInterYZLT, GirderSolid, ErrorRebar, False)
                    MTJInter = GetInterSolid(girderInterElem.colInterMTJ, GirderSolid, ErrorRebar, False)
                    DLJCInter = GetInterSolid(girderInterElem.colInterDLJC, GirderSolid, ErrorRebar, False)
                    JSJInter = GetInterSolid(girderInterElem.colInterJSJ, GirderSolid, ErrorRebar, False)
                    JCLInter = GetInterSolid(girderInterElem.colInterJCL, GirderSolid, ErrorRebar, False)
                    TXJCInter = GetInterSolid(girderInterElem.colInterTXJC, GirderSolid, ErrorRebar, False)
                    SBJCInter = GetInterSolid(girderInterElem.colInterSBJC, GirderSolid, ErrorRebar, False)
                    ZMInter = GetInterSolid(girderInterElem.colInterZM, GirderSolid, ErrorRebar, False)
                    PoleInter = GetInterSolid(girderInterElem.colInterPole, GirderSolid, ErrorRebar, False)
                    ' TWall here uses plain GetInterSolid without the parallel flags, so those
                    ' flags do not affect non-planar faces.
                    HJDInter = GetInterSolidHJD(girderInterElem.colInterHJD, GirderSolid, ErrorRebar, False)
                    TWInter = GetInterSolid(girderInterElem.colInterTWall, GirderSolid, ErrorRebar, False)
                    Girder1Inter = GetInterSolid(girderInterElem.colInterGirder1, GirderSolid, ErrorRebar, False)
                    Girder2Inter = GetInterSolid(girderInterElem.colInterGirder2, GirderSolid, ErrorRebar, False)
                    BoardInter = GetInterSolid(girderInterElem.colInterBoard, GirderSolid, ErrorRebar, False)
                    TYTGInter = GetInterSolid(girderInterElem.colInterTYTG, GirderSolid, ErrorRebar, False)
                    YXInter = GetInterSolid(girderInterElem.colInterYX, GirderSolid, ErrorRebar, False)
                    YPInter = GetInterSolid(girderInterElem.colInterYP, GirderSolid, ErrorRebar, False)
                    LJYInter = GetInterSolid(girderInterElem.colInterLJY, GirderSolid, ErrorRebar, False)
                    StairsInter = GetInterSolid(girderInterElem.colInterStairs, GirderSolid, ErrorRebar, False)
                    StairsLandingInter = GetInterSolid(girderInterElem.colInterStairsLanding, GirderSolid, ErrorRebar, False)
                    ' Clearing the flag lets later non-planar faces, including those in the
                    ' top-support pass, reuse these lists without recomputing them.
                    isNeedCalc = False
                End If
                ' For a non-planar face, GetNeedSubArea measures per group the part of this face
                ' covered by that group's Inter solids. The result is added unscaled and without
                ' the priority merge used for planar faces, and no ids are recorded in
                ' col3DCheckId on this path.
                moduleInfo.interYZZModule += GetNeedSubArea(mould1Face, YZZInter, True)
                moduleInfo.interYZLModule += GetNeedSubArea(mould1Face, YZLInter, True)
                moduleInfo.interYZQModule += GetNeedSubArea(mould1Face, YZQInter, True)
                moduleInfo.interYZBModule += GetNeedSubArea(mould1Face, YZBInter, True)
                moduleInfo.interYZYTBModule += GetNeedSubArea(mould1Face, YZYTBInter, True)
                moduleInfo.interYZKTBModule += GetNeedSubArea(mould1Face, YZKTBInter, True)
                moduleInfo.interYZLTModule += GetNeedSubArea(mould1Face, YZLTInter, True)
                moduleInfo.interMTJModule += GetNeedSubArea(mould1Face, MTJInter, True)
                moduleInfo.interDLJCModule += GetNeedSubArea(mould1Face, DLJCInter, True)
                moduleInfo.interJSJModule += GetNeedSubArea(mould1Face, JSJInter, True)
                moduleInfo.interJCLModule += GetNeedSubArea(mould1Face, JCLInter, True)
                moduleInfo.interTXJCModule += GetNeedSubArea(mould1Face, TXJCInter, True)
                moduleInfo.interSBJCModule += GetNeedSubArea(mould1Face, SBJCInter, True)
                moduleInfo.interZMModule += GetNeedSubArea(mould1Face, ZMInter, True)
                moduleInfo.interPoleModule += GetNeedSubArea(mould1Face, PoleInter, True)
                moduleInfo.interHJDModule += GetNeedSubArea(mould1Face, HJDInter, True)
                moduleInfo.interTWallModule += GetNeedSubArea(mould1Face, TWInter, True)
                ' Both girder groups add into interGirderModule, matching the shared priority 12
                ' on the planar path.
                moduleInfo.interGirderModule += GetNeedSubArea(mould1Face, Girder1Inter, True)
                moduleInfo.interGirderModule += GetNeedSubArea(mould1Face, Girder2Inter, True)
                moduleInfo.interBoardModule += GetNeedSubArea(mould1Face, BoardInter, True)
                moduleInfo.interTYTGModule += GetNeedSubArea(mould1Face, TYTGInter, True)
                moduleInfo.interYXModule += GetNeedSubArea(mould1Face, YXInter, True)
                moduleInfo.interYPModule += GetNeedSubArea(mould1Face, YPInter, True)
                moduleInfo.interLJYModule += GetNeedSubArea(mould1Face, LJYInter, True)
                moduleInfo.interStairsModule += GetNeedSubArea(mould1Face, StairsInter, True)
                moduleInfo.interStairsLandingModule += GetNeedSubArea(mould1Face, StairsLandingInter, True)

            End If
        Next
        '是否需要添加斜撑的顶托面积
        If isAddDt Then
            '需要计算顶托面积
            Dim dtFace As Collection = New Collection
            ' leftPf and rightPf are class fields; only the non-null ones are collected, and if
            ' both are Nothing an empty collection is passed on.
            If leftPf IsNot Nothing Then dtFace.Add(leftPf)
            If rightPf IsNot Nothing Then dtFace.Add(rightPf)
            ' The faces returned here are the ones whose area goes into DtArea. A null or empty
            ' result skips the whole top-support pass and leaves DtArea unchanged.
            Dim equalAreaFace = CalcGeometry3D.GetEqualAppointSizeFace(curEle, dtFace)
            If equalAreaFace IsNot Nothing AndAlso equalAreaFace.Count > 0 Then
                For Each oneFace As Face In equalAreaFace
                    ' Face.Area is in Revit's internal square feet, and multiplying by 304.8 twice
                    ' gives square millimetres, so 1 square foot adds 92,903.04. The full area is
                    ' added before the bottom-face check below, so a face skipped there keeps its
                    ' whole area in DtArea with nothing subtracted.
                    DtArea += oneFace.Area * 304.8 * 304.8
                    ' The same horizontal-normal test as for mould faces picks the flattening
                    ' overload for this face.
                    Dim isHalf As Boolean = False
                    If Math.Abs(oneFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(oneFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isHalf = True
                    End If
                    If Not isAddBottom Then
                        '不输出底面
                        If oneFace.Equals(bottomFace) = True Then
                            Continue For
                        End If
                    End If
                    ' Planar faces are handled as in the first pass, except that overlaps reduce
                    ' DtArea instead of filling moduleInfo.
                    If TypeOf oneFace Is PlanarFace Then
                        If CalcGeometry3D.GetRelativeCoordinate(oneFace, ptTempX, ptTempY, relativeOri, relativeX, relativeY,
                        XyzRefPtStr) = True Then
                            ' The shared axisInfo is rewritten for this face, so the first pass's
                            ' last frame is not reused here.
                            axisInfo.axisX = ptTempX
                            axisInfo.axisY = ptTempY
                            axisInfo.originPt = relativeOri
                            axisInfo.vectorX = relativeX
                            axisInfo.vectorY = relativeY
                            axisInfo.yRef = relativeYDistance
                            axisInfo.xRef = relativeXDistance
                            axisInfo.xyzRef = XyzRefPtStr
                            Dim tempGraphy() As GraphicsWithHole = Nothing
                            If isHalf Then
                                CalcTransform.TransformFaceToAreaGraphy(oneFace, tempGraphy)
                            Else
                                CalcTransform.TransformFaceToAreaGraphy(oneFace, axisInfo, tempGraphy)
                            End If
                            Dim overlapObjInfo As List(Of BasicOverObjClass1)
                            If tempGraphy IsNot Nothing Then
                                For Each checkGraph As GraphicsWithHole In tempGraphy
                                    ' The same groups and priorities as the first pass are
                                    ' collected, so the priority merge resolves overlaps the same
                                    ' way.
                                    overlapObjInfo = Nothing
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZZDiff, YZZSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZLDiff, YZLSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZQDiff, YZQSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZBDiff, YZBSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZYTBDiff, YZYTBSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZKTBDiff, YZKTBSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YZLTDiff, YZLTSolid, axisInfo, 1, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, MTJDiff, MTJSolid, axisInfo, 2, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, DLJCDiff, DLJCSolid, axisInfo, 3, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, JSJDiff, JSJSolid, axisInfo, 4, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, JCLDiff, JCLSolid, axisInfo, 5, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, TXJCDiff, TXJCSolid, axisInfo, 6, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, SBJCDiff, SBJCSolid, axisInfo, 7, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, ZMDiff, ZMSolid, axisInfo, 8, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, PoleDiff, PoleSolid, axisInfo, 9, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, HJDDiff, HJDSolid, axisInfo, 10, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, TWDiff, TWSolid, axisInfo, 11, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, Girder1Diff, Girder1Solid, axisInfo, 12, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, Girder2Diff, axisInfo, 12, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, BoardDiff, BoardSolid, axisInfo, 13, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, TYTGDiff, TYTGSolid, axisInfo, 14, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YXDiff, YXSolid, axisInfo, 15, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, YPDiff, YPSolid, axisInfo, 16, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, LJYDiff, LJYSolid, axisInfo, 17, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, StairsDiff, StairsSolid, axisInfo, 18, overlapObjInfo)
                                    GetAreaGraphyParam(checkGraph, oneFace, isHalf, StairsLandingDiff, StairsLandingSolid, axisInfo, 19, overlapObjInfo)
                                    ' A graphic with no candidate overlap keeps its full area in
                                    ' DtArea.
                                    If overlapObjInfo Is Nothing OrElse overlapObjInfo.Count = 0 Then
                                        Continue For
                                    End If
                                    Dim basicInfo1 As New BasicOverObjClass1
                                    basicInfo1.priority = 0
                                    basicInfo1.obj = checkGraph
                                    Dim resultOverInfo As List(Of BasicOverObjClass)
                                    resultOverInfo = Nothing
                                    GetModuleOverObj(basicInfo1, overlapObjInfo, resultOverInfo)
                                    If resultOverInfo IsNot Nothing AndAlso resultOverInfo.Count <> 0 Then
                                        For Each addAllOverObj As BasicOverObjClass In resultOverInfo
                                            ' Here CalcArea is subtracted as returned, with no
                                            ' division by 1000. The item's priority is not read,
                                            ' so every group's overlap reduces DtArea alike.
                                            Dim checkArea As Double = addAllOverObj.obj.CalcArea
                                            DtArea = DtArea - checkArea
                                            ' Ids from this pass join the same col3DCheckId as the
                                            ' mould-face pass, under the same duplicate-key guard.
                                            If Not col3DCheckId.Contains(addAllOverObj.id.ToString) Then
                                                col3DCheckId.Add(addAllOverObj.id, addAllOverObj.id.ToString)
                                            End If
                                        Next

                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' If the first pass already met a non-planar face, these lists are reused;
                        ' otherwise they are computed here on first need.
                        If isNeedCalc Then
                            YZZInter = GetInterSolidYZZ(girderInterElem.colInterYZZ, GirderSolid, ErrorRebar, False)
                            YZLInter = GetInterSolidYZL(girderInterElem.colInterYZL, GirderSolid, ErrorRebar, False)
                            YZQInter = GetInterSolidYZQ(girderInterElem.colInterYZQ, GirderSolid, ErrorRebar, False)
                            YZBInter = GetInterSolidYZB(girderInterElem.colInterYZB, GirderSolid, ErrorRebar, False)
                            YZYTBInter = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, GirderSolid, ErrorRebar, False)
                            YZKTBInter = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, GirderSolid, ErrorRebar, False)
                            YZLTInter = GetInterSolid(girderInterElem.colInterYZLT, GirderSolid, ErrorRebar, False)
                            MTJInter = GetInterSolid(girderInterElem.colInterMTJ, GirderSolid, ErrorRebar, False)
                            DLJCInter = GetInterSolid(girderInterElem.colInterDLJC, GirderSolid, ErrorRebar, False)
                            JSJInter = GetInterSolid(girderInterElem.colInterJSJ, GirderSolid, ErrorRebar, False)
                            JCLInter = GetInterSolid(girderInterElem.colInterJCL, GirderSolid, ErrorRebar, False)
                            TXJCInter = GetInterSolid(girderInterElem.colInterTXJC, GirderSolid, ErrorRebar, False)
                            SBJCInter = GetInterSolid(girderInterElem.colInterSBJC, GirderSolid, ErrorRebar, False)
                            ZMInter = GetInterSolid(girderInterElem.colInterZM, GirderSolid, ErrorRebar, False)
                            PoleInter = GetInterSolid(girderInterElem.colInterPole, GirderSolid, ErrorRebar, False)
                            HJDInter = GetInterSolidHJD(girderInterElem.colInterHJD, GirderSolid, ErrorRebar, False)
                            TWInter = GetInterSolid(girderInterElem.colInterTWall, GirderSolid, ErrorRebar, False)
                            Girder1Inter = GetInterSolid(girderInterElem.colInterGirder1, GirderSolid, ErrorRebar, False)
                            Girder2Inter = GetInterSolid(girderInterElem.colInterGirder2, GirderSolid, ErrorRebar, False)
                            BoardInter = GetInterSolid(girderInterElem.colInterBoard, GirderSolid, ErrorRebar, False)
                            TYTGInter = GetInterSolid(girderInterElem.colInterTYTG, GirderSolid, ErrorRebar, False)
                            YXInter = GetInterSolid(girderInterElem.colInterYX, GirderSolid, ErrorRebar, False)
                            YPInter = GetInterSolid(girderInterElem.colInterYP, GirderSolid, ErrorRebar, False)
                            LJYInter = GetInterSolid(girderInterElem.colInterLJY, GirderSolid, ErrorRebar, False)
                            StairsInter = GetInterSolid(girderInterElem.colInterStairs, GirderSolid, ErrorRebar, False)
                            StairsLandingInter = GetInterSolid(girderInterElem.colInterStairsLanding, GirderSolid, ErrorRebar, False)
                            isNeedCalc = False
                        End If
                        ' Each GetNeedSubArea result is multiplied by one million before
                        ' subtraction, so a result of 0.02 removes 20,000 from DtArea. All 26
                        ' groups are subtracted from the same face independently, with no priority
                        ' merge.
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZZInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZLInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZQInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZBInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZYTBInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZKTBInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YZLTInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, MTJInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, DLJCInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, JSJInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, JCLInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, TXJCInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, SBJCInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, ZMInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, PoleInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, HJDInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, TWInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, Girder1Inter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, Girder2Inter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, BoardInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, TYTGInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YXInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, YPInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, LJYInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, StairsInter, True) * 1000.0# * 1000.0#
                        DtArea = DtArea - GetNeedSubArea(oneFace, StairsLandingInter, True) * 1000.0# * 1000.0#

                    End If
                Next
            End If
        End If
        ' Reports the errors collected in ErrorRebar for curEle under calcItem; this runs on every
        ' path except the early empty-input return.
        AddErrorInfo(curEle, ErrorRebar, calcItem)
        ' moduleInfo holds only the per-group overlap totals; the top-support figure goes back
        ' through DtArea and the overlapping element ids through col3DCheckId.
        Return moduleInfo
    End Function

End Class
