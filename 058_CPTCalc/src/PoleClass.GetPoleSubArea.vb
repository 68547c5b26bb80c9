' Measures how much of a pole's face area is covered by neighbouring elements of about twenty
' categories, and sums that area per category into a PoleModuleInfo. The pole solid is first split
' against each category's element collection into intersecting and differing solids. Each planar
' face is then turned into outlines, and every outline is tested against every category under a
' numeric priority code. Overlaps are resolved so each covered patch counts once, and its area is
' routed to a field by that code. Non-planar faces instead use solid intersections that are built
' once and added directly.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports CptLib
Imports MTJClass

Partial Public Class PoleClass
    Inherits CPTCalc.BaseGraphy
#Region "方法"
    ''' <summary>
    ''' Returns the per-category covered areas for the faces in curFaceArr, measured against the
    ''' element collections held in poleInterElem. col3DCheckId is shared with the caller and gains
    ''' the id of each element whose planar overlap was counted. CalcItem is used only when
    ''' reporting subId at the end. isKQPole only changes which GetAreaGraphyParam overload is used
    ''' for codes 11 to 18.
    ''' </summary>
    Private Function GetPoleSubArea(ByVal curSolid As Solid, ByVal curFaceArr As FaceArray, ByVal isKQPole As Boolean, ByVal poleInterElem As PoleAreaInterElem, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As PoleModuleInfo
        Dim returnInfo As New PoleModuleInfo
        ' If any of the three inputs is missing, the result is a fresh PoleModuleInfo with no
        ' areas added, and AddErrorInfo is not called.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse poleInterElem Is Nothing Then
            Return returnInfo
        End If
        ' oldSolid names the same Solid object as curSolid. Every intersection helper below, on
        ' the planar path and the curved path alike, cuts against it.
        Dim oldSolid As Solid = curSolid
        ' subId is one collection shared by every GetInterAndDiffSolid and GetInterSolid call in
        ' this method, including the ones inside the face loop. It is handed to AddErrorInfo only
        ' after all of them have run.
        Dim subId As New Collection
        Dim colRemoveSolid As New Collection

        ' Each category gets three lists. The inter and diff lists are filled right away and feed
        ' the planar-face path. The curve list stays empty unless a non-planar face is met, at
        ' which point it is replaced by a GetInterSolid result.
        Dim interYZZSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZZSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZZSolid As New List(Of CptLib.SolidInfo)
        ' The first six shear-wall groups use their own typed variants of the split helper. Every
        ' split call passes the same trailing False.
        Call GetInterAndDiffSolidYZZ(oldSolid, poleInterElem.colInterYZZ,
                      interYZZSolid, diffYZZSolid, subId, False)

        Dim interYZLSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZLSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZLSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolidYZL(oldSolid, poleInterElem.colInterYZL,
                               interYZLSolid, diffYZLSolid, subId, False)

        Dim interYZQSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZQSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZQSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolidYZQ(oldSolid, poleInterElem.colInterYZQ,
                               interYZQSolid, diffYZQSolid, subId, False)

        Dim interYZBSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZBSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZBSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolidYZB(oldSolid, poleInterElem.colInterYZB,
                               interYZBSolid, diffYZBSolid, subId, False)

        Dim interYZYTBSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZYTBSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZYTBSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolidYZYTB(oldSolid, poleInterElem.colInterYZYTB,
                                 interYZYTBSolid, diffYZYTBSolid, subId, False)

        Dim interYZKTBSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZKTBSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZKTBSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolidYZKTB(oldSolid, poleInterElem.colInterYZKTB,
                                 interYZKTBSolid, diffYZKTBSolid, subId, False)

        Dim interYZLTSolid As New List(Of CptLib.SolidInfo)
        Dim diffYZLTSolid As New List(Of CptLib.SolidInfo)
        Dim curveYZLTSolid As New List(Of CptLib.SolidInfo)
        ' YZLT goes through the generic splitter, yet it still joins the shear-wall groups under
        ' priority code 1 further down.
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterYZLT,
                               interYZLTSolid, diffYZLTSolid, subId, False)

        Dim interMTJSolid As New List(Of CptLib.SolidInfo)
        Dim diffMTJSolid As New List(Of CptLib.SolidInfo)
        Dim curveMTJSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterMTJ,
                               interMTJSolid, diffMTJSolid, subId, False)

        Dim interDLJCSolid As New List(Of CptLib.SolidInfo)
        Dim diffDLJCSolid As New List(Of CptLib.SolidInfo)
        Dim curveDLJCSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterDLJC,
                               interDLJCSolid, diffDLJCSolid, subId, False)

        Dim interZDSolid As New List(Of CptLib.SolidInfo)
        Dim diffZDSolid As New List(Of CptLib.SolidInfo)
        Dim curveZDSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterZD,
                               interZDSolid, diffZDSolid, subId, False)

        Dim interJSJSolid As New List(Of CptLib.SolidInfo)
        Dim diffJSJSolid As New List(Of CptLib.SolidInfo)
        Dim curveJSJSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterJSJ,
                               interJSJSolid, diffJSJSolid, subId, False)

        Dim interJCLSolid As New List(Of CptLib.SolidInfo)
        Dim diffJCLSolid As New List(Of CptLib.SolidInfo)
        Dim curveJCLSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterJCL,
                               interJCLSolid, diffJCLSolid, subId, False)

        Dim interTXJCSolid As New List(Of CptLib.SolidInfo)
        Dim diffTXJCSolid As New List(Of CptLib.SolidInfo)
        Dim curveTXJCSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterTXJC,
                               interTXJCSolid, diffTXJCSolid, subId, False)

        Dim interSBJCSolid As New List(Of CptLib.SolidInfo)
        Dim diffSBJCSolid As New List(Of CptLib.SolidInfo)
        Dim curveSBJCSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterSBJC,
                               interSBJCSolid, diffSBJCSolid, subId, False)

        Dim interZMSolid As New List(Of CptLib.SolidInfo)
        Dim diffZMSolid As New List(Of CptLib.SolidInfo)
        Dim curveZMSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterZM,
                             interZMSolid, diffZMSolid, subId, False)

        Dim interPoleSolid As New List(Of CptLib.SolidInfo)
        Dim diffPoleSolid As New List(Of CptLib.SolidInfo)
        Dim curvePoleSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterPole,
                               interPoleSolid, diffPoleSolid, subId, False)

        Dim interTWallSolid As New List(Of CptLib.SolidInfo)
        Dim diffTWallSolid As New List(Of CptLib.SolidInfo)
        Dim curveTWallSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterTWall,
                               interTWallSolid, diffTWallSolid, subId, False)

        Dim interGirderSolid As New List(Of CptLib.SolidInfo)
        Dim diffGirderSolid As New List(Of CptLib.SolidInfo)
        Dim curveGirderSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterGirder,
                               interGirderSolid, diffGirderSolid, subId, False)

        Dim interRFQGirderSolid As New List(Of CptLib.SolidInfo)
        Dim diffRFQGirderSolid As New List(Of CptLib.SolidInfo)
        Dim curveRFQGirderSolid As New List(Of CptLib.SolidInfo)
        ' This is the one category whose source is poleInterElem.listInterRFQGirder rather than a
        ' col member. Its results go to InterRFQGirderModule.
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.listInterRFQGirder,
                               interRFQGirderSolid, diffRFQGirderSolid, subId, False)

        Dim interBoardSolid As New List(Of CptLib.SolidInfo)
        Dim diffBoardSolid As New List(Of CptLib.SolidInfo)
        Dim curveBoardSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterBoard,
                               interBoardSolid, diffBoardSolid, subId, False)

        Dim interQWallSolid As New List(Of CptLib.SolidInfo)
        Dim diffQWallSolid As New List(Of CptLib.SolidInfo)
        Dim interQWallPolySolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colinterQwall,
                               interQWallSolid, diffQWallSolid, subId, False)

        Dim interFBSolid As New List(Of CptLib.SolidInfo)
        Dim diffFBSolid As New List(Of CptLib.SolidInfo)
        Dim curveFBSolid As New List(Of CptLib.SolidInfo)
        ' Stairs-landing elements are kept in the FB-named lists. Their area ends up in
        ' InterStairsLandingModule, under code 15 on planar faces.
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterStairsLanding, interFBSolid, diffFBSolid, subId, False)

        Dim interLJYSolid As New List(Of CptLib.SolidInfo)
        Dim diffLJYSolid As New List(Of CptLib.SolidInfo)
        Dim curveLJYSolid As New List(Of CptLib.SolidInfo)
        Call GetInterAndDiffSolid(oldSolid, poleInterElem.colInterLJY, interLJYSolid, diffLJYSolid, subId, False)

        Dim interMCDSolid As New List(Of CptLib.SolidInfo)
        Dim diffMCDSolid As New List(Of CptLib.SolidInfo)
        Dim curveMCDSolid As New List(Of CptLib.SolidInfo)
        ' The MCD group uses its own splitter, which takes no trailing flag.
        Call GetInterAndDiffMCDSolid(oldSolid, poleInterElem.colInterMCD, interMCDSolid, diffMCDSolid, subId)

        Dim tmpCurFace As Face
        Dim faceNormal As XYZ

        Dim line1 As Line = Nothing
        Dim line2 As Line = Nothing
        Dim origPt As XYZ = Nothing
        Dim pt1 As XYZ = Nothing
        Dim pt2 As XYZ = Nothing
        Dim ptxrefX As Double = Nothing
        Dim ptxrefY As Double = Nothing
        Dim xyzrefStr As String = Nothing
        ' One axisInfo is reused for every face. Its fields are overwritten each time
        ' GetRelativeCoordinate succeeds, so it always describes the face currently being
        ' processed.
        Dim axisInfo As New AxisInformation

        '非平面只求取一次相交实体
        Dim isFirst As Boolean = True

        ' When the face array is empty, no area is added at all. AddErrorInfo still runs with
        ' whatever the initial split calls put in subId.
        If curFaceArr IsNot Nothing AndAlso curFaceArr.Size > 0 Then
            Dim isVerticalFace As Boolean
            ' b3DCurve receives the outlines, each possibly with holes, that one planar face is
            ' converted into.
            Dim b3DCurve() As CptLib.GraphicsWithHole = Nothing

            For Each tmpCurFace In curFaceArr    '遍历面 
                ' Planar faces go through 2-D outline overlap with per-piece attribution. Any
                ' other face type falls to the solid-intersection path in the Else branch.
                If TypeOf tmpCurFace Is PlanarFace Then '这个要转换
                    isVerticalFace = False
                    ' A planar face has a single normal, so sampling it at UV(0.5, 0.5) is enough.
                    ' isVerticalFace becomes True when the normal's Z is within PRECISION of +1 or
                    ' -1. For example, a normal of (0, 0, -1) on an underside face sets it, while
                    ' (1, 0, 0) leaves it False.
                    faceNormal = tmpCurFace.ComputeNormal(New UV(0.5, 0.5))
                    If Math.Abs(faceNormal.Z - 1) < PRECISION OrElse Math.Abs(faceNormal.Z + 1) < PRECISION Then '平面
                        isVerticalFace = True
                    End If

                    ' The axis lines, origin and direction points copied into axisInfo come from
                    ' this call. When it returns False, the face adds nothing and axisInfo keeps
                    ' the previous face's values.
                    If CalcGeometry3D.GetRelativeCoordinate(tmpCurFace, line1, line2, origPt, pt1, pt2, xyzrefStr) Then
                        axisInfo.axisX = line1
                        axisInfo.axisY = line2
                        axisInfo.originPt = origPt
                        axisInfo.vectorX = pt1
                        axisInfo.vectorY = pt2
                        axisInfo.yRef = ptxrefY
                        axisInfo.xRef = ptxrefX
                        axisInfo.xyzRef = xyzrefStr
                        ' b3DCurve is cleared for each face, so that a transform producing no
                        ' outlines cannot leave the previous face's outlines to be counted again.
                        b3DCurve = Nothing
                        ' Faces flagged by the normal test use the overload without axes. All
                        ' other planar faces are converted with the face-local axes just set in
                        ' axisInfo.
                        If isVerticalFace Then
                            CalcTransform.TransformFaceToAreaGraphy(tmpCurFace, b3DCurve)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(tmpCurFace, axisInfo, b3DCurve)
                        End If

                        If Not b3DCurve Is Nothing Then
                            For Each c3DCurve As CptLib.GraphicsWithHole In b3DCurve
                                ' The list is recreated for each outline, so covered pieces from
                                ' one outline never mix with those of another. It stays Nothing
                                ' unless one of the GetAreaGraphyParam calls below adds to it.
                                Dim needSubAreaInfo As List(Of CptLib.BasicOverObjClass1) = Nothing

                                '求取需要减掉的构件面积
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZZSolid, interYZZSolid, axisInfo, 1, needSubAreaInfo)
                                ' The number passed before needSubAreaInfo is the priority code
                                ' the Select Case below reads back. All seven shear-wall groups
                                ' share code 1 and are told apart later by the element's component
                                ' class name.
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZLSolid, interYZLSolid, axisInfo, 1, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZQSolid, interYZQSolid, axisInfo, 1, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZBSolid, interYZBSolid, axisInfo, 1, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZYTBSolid, interYZYTBSolid, axisInfo, 1, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZKTBSolid, interYZKTBSolid, axisInfo, 1, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffYZLTSolid, interYZLTSolid, axisInfo, 1, needSubAreaInfo)
                                ' Codes 2 to 10 each match exactly one category and one returnInfo
                                ' field. Changing a code here means changing the matching Case as
                                ' well.
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffMTJSolid, interMTJSolid, axisInfo, 2, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffDLJCSolid, interDLJCSolid, axisInfo, 3, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffZDSolid, interZDSolid, axisInfo, 4, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffJSJSolid, interJSJSolid, axisInfo, 5, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffJCLSolid, interJCLSolid, axisInfo, 6, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffTXJCSolid, interTXJCSolid, axisInfo, 7, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffSBJCSolid, interSBJCSolid, axisInfo, 8, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffZMSolid, interZMSolid, axisInfo, 9, needSubAreaInfo)
                                GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffPoleSolid, interPoleSolid, axisInfo, 10, needSubAreaInfo)
                                ' For a non-KQ pole, codes 11 to 17 pass both the diff and inter
                                ' lists, except code 16, which passes diff only. Code 18 also
                                ' passes diff only. For a KQ pole, all of codes 11 to 18 pass only
                                ' the diff list.
                                If Not isKQPole Then
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffTWallSolid, interTWallSolid, axisInfo, 11, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffGirderSolid, interGirderSolid, axisInfo, 12, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffRFQGirderSolid, interRFQGirderSolid, axisInfo, 13, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffBoardSolid, interBoardSolid, axisInfo, 14, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffFBSolid, interFBSolid, axisInfo, 15, needSubAreaInfo)
                                    ' LJY is passed without its inter list in both branches, so it
                                    ' uses the shorter overload whether or not the pole is KQ.
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffLJYSolid, axisInfo, 16, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffMCDSolid, interMCDSolid, axisInfo, 17, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffQWallSolid, axisInfo, 18, needSubAreaInfo)
                                Else
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffTWallSolid, axisInfo, 11, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffGirderSolid, axisInfo, 12, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffRFQGirderSolid, axisInfo, 13, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffBoardSolid, axisInfo, 14, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffFBSolid, axisInfo, 15, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffLJYSolid, axisInfo, 16, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffMCDSolid, axisInfo, 17, needSubAreaInfo)
                                    GetAreaGraphyParam(c3DCurve, tmpCurFace, isVerticalFace, diffQWallSolid, axisInfo, 18, needSubAreaInfo)
                                End If

                                ' An outline that no component touches is skipped without calling
                                ' GetModuleOverObj.
                                If needSubAreaInfo IsNot Nothing AndAlso needSubAreaInfo.Count <> 0 Then
                                    Dim baseCurve3DClass As New CptLib.BasicOverObjClass1
                                    ' The face outline is given priority 0, below every component
                                    ' code from 1 to 18, as the base for overlap resolution. The
                                    ' pieces that come back carry a component's priority and id,
                                    ' which the loop below reads.
                                    baseCurve3DClass.priority = 0
                                    baseCurve3DClass.obj = c3DCurve
                                    Dim noOverCurve3DInfo As List(Of CptLib.BasicOverObjClass) = Nothing
                                    '对已求得的构件情况,求取不重复的重叠情况
                                    GetModuleOverObj(baseCurve3DClass, needSubAreaInfo, noOverCurve3DInfo)
                                    '得到了不重叠的部分
                                    If noOverCurve3DInfo IsNot Nothing AndAlso noOverCurve3DInfo.Count <> 0 Then
                                        For Each baseOverobj As CptLib.BasicOverObjClass In noOverCurve3DInfo
                                            ' The raw outline area is divided by 1,000,000. For
                                            ' example, a CalcArea of 2,500,000 adds 2.5 to the
                                            ' chosen field.
                                            Dim tmpInterArea As Double = baseOverobj.obj.CalcArea() / 1000 / 1000
                                            ' A piece whose priority is not 1 to 18 matches no
                                            ' Case and adds no area, but its id is still recorded
                                            ' below.
                                            Dim id As Integer = baseOverobj.priority
                                            Select Case (id)
                                                Case 1 '剪力墙子类
                                                    ' For code 1, the element is fetched by the piece's
                                                    ' id and its component class name decides the field.
                                                    ' The two names on the YZQ line share one field. The
                                                    ' name routed to InterYZNEQModule has no input group
                                                    ' of its own in this method. Any other name adds
                                                    ' nothing.
                                                    Dim tmpComponentClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(baseOverobj.id)), m_doc, "")
                                                    If tmpComponentClass = "墙内剪力墙" Then
                                                        returnInfo.InterYZZModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "墙间剪力墙" Then
                                                        returnInfo.InterYZLModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "墙端剪力墙" OrElse tmpComponentClass = "独立剪力墙" Then
                                                        returnInfo.InterYZQModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "人防门框墙" Then
                                                        returnInfo.InterYZNEQModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "剪力墙边框" Then
                                                        returnInfo.InterYZBModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "梁上剪力墙边框" Then
                                                        returnInfo.InterYZYTBModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "框架梁下剪力墙边框" Then
                                                        returnInfo.InterYZKTBModule += tmpInterArea
                                                    ElseIf tmpComponentClass = "临时剪力墙" Then
                                                        returnInfo.InterYZLTModule += tmpInterArea
                                                    End If
                                                Case 2
                                                    returnInfo.InterMTJModule += tmpInterArea
                                                Case 3
                                                    returnInfo.InterDLJCModule += tmpInterArea
                                                Case 4
                                                    returnInfo.InterZDModule += tmpInterArea
                                                Case 5
                                                    returnInfo.InterJSJModule += tmpInterArea
                                                Case 6
                                                    returnInfo.InterJCLModule += tmpInterArea
                                                Case 7
                                                    returnInfo.InterTXJCModule += tmpInterArea
                                                Case 8
                                                    returnInfo.InterSBJCModule += tmpInterArea
                                                Case 9
                                                    returnInfo.InterZMModule += tmpInterArea
                                                Case 10
                                                    returnInfo.InterPoleModule += tmpInterArea
                                                Case 11
                                                    returnInfo.InterTWallModule += tmpInterArea
                                                Case 12
                                                    returnInfo.InterGirderModule += tmpInterArea
                                                Case 13
                                                    returnInfo.InterRFQGirderModule += tmpInterArea
                                                Case 14 '板
                                                    returnInfo.InterBoardModule += tmpInterArea
                                                Case 15 '梯段休息平台
                                                    returnInfo.InterStairsLandingModule += tmpInterArea
                                                Case 16 '连接板
                                                    returnInfo.InterLJYModule += tmpInterArea
                                                Case 17 '主电缆沟
                                                    returnInfo.InterMCDModule += tmpInterArea
                                                Case 18 '墙
                                                    returnInfo.InterQWallModule += tmpInterArea
                                            End Select
                                            ' VBA-style Collection.Add throws when the key already
                                            ' exists. The Contains check lets an element that
                                            ' overlaps several faces or outlines be recorded only
                                            ' once, keyed by its id text.
                                            If col3DCheckId.Contains(baseOverobj.id.ToString) = False Then
                                                col3DCheckId.Add(baseOverobj.id, baseOverobj.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' The curved-path intersection solids depend only on oldSolid and
                    ' poleInterElem, not on the face. So they are built on the first non-planar
                    ' face and reused for every later one, and planar faces never trigger them.
                    If isFirst Then '不是平面，用曲面求交面积
                        curveYZZSolid = GetInterSolidYZZ(poleInterElem.colInterYZZ, oldSolid, subId, False)
                        curveYZLSolid = GetInterSolidYZL(poleInterElem.colInterYZL, oldSolid, subId, False)
                        curveYZQSolid = GetInterSolidYZQ(poleInterElem.colInterYZQ, oldSolid, subId, False)
                        curveYZBSolid = GetInterSolidYZB(poleInterElem.colInterYZB, oldSolid, subId, False)
                        curveYZYTBSolid = GetInterSolidYZYTB(poleInterElem.colInterYZYTB, oldSolid, subId, False)
                        curveYZKTBSolid = GetInterSolidYZKTB(poleInterElem.colInterYZKTB, oldSolid, subId, False)
                        curveYZLTSolid = GetInterSolid(poleInterElem.colInterYZLT, oldSolid, subId, False)
                        curveMTJSolid = GetInterSolid(poleInterElem.colInterMTJ, oldSolid, subId, False)
                        curveDLJCSolid = GetInterSolid(poleInterElem.colInterDLJC, oldSolid, subId, False)
                        curveZDSolid = GetInterSolid(poleInterElem.colInterZD, oldSolid, subId, False)
                        curveJSJSolid = GetInterSolid(poleInterElem.colInterJSJ, oldSolid, subId, False)
                        curveJCLSolid = GetInterSolid(poleInterElem.colInterJCL, oldSolid, subId, False)
                        curveTXJCSolid = GetInterSolid(poleInterElem.colInterTXJC, oldSolid, subId, False)
                        curveSBJCSolid = GetInterSolid(poleInterElem.colInterSBJC, oldSolid, subId, False)
                        curveZMSolid = GetInterSolid(poleInterElem.colInterZM, oldSolid, subId, False)
                        curvePoleSolid = GetInterSolid(poleInterElem.colInterPole, oldSolid, subId, False)
                        curveTWallSolid = GetInterSolid(poleInterElem.colInterTWall, oldSolid, subId, False)
                        curveGirderSolid = GetInterSolid(poleInterElem.colInterGirder, oldSolid, subId, False)
                        curveRFQGirderSolid = GetInterSolid(poleInterElem.listInterRFQGirder, oldSolid, subId, False)
                        curveBoardSolid = GetInterSolid(poleInterElem.colInterBoard, oldSolid, subId, False)
                        curveFBSolid = GetInterSolid(poleInterElem.colInterStairsLanding, oldSolid, subId, False)
                        curveLJYSolid = GetInterSolid(poleInterElem.colInterLJY, oldSolid, subId, False)
                        curveMCDSolid = GetInterSolidMCD(poleInterElem.colInterMCD, oldSolid, subId, False)
                        isFirst = False  '更新标识
                    End If
                    ' On this path each category's area is added straight to its field. There is
                    ' no overlap resolution between categories, no update of col3DCheckId, and
                    ' isKQPole is not consulted. The shear-wall groups go directly to their own
                    ' fields here rather than through the class-name lookup.
                    returnInfo.InterYZZModule += GetNeedSubArea(tmpCurFace, curveYZZSolid, True)
                    returnInfo.InterYZLModule += GetNeedSubArea(tmpCurFace, curveYZLSolid, True)
                    returnInfo.InterYZQModule += GetNeedSubArea(tmpCurFace, curveYZQSolid, True)
                    returnInfo.InterYZBModule += GetNeedSubArea(tmpCurFace, curveYZBSolid, True)
                    returnInfo.InterYZYTBModule += GetNeedSubArea(tmpCurFace, curveYZYTBSolid, True)
                    returnInfo.InterYZKTBModule += GetNeedSubArea(tmpCurFace, curveYZKTBSolid, True)
                    returnInfo.InterYZLTModule += GetNeedSubArea(tmpCurFace, curveYZLTSolid, True)
                    returnInfo.InterMTJModule += GetNeedSubArea(tmpCurFace, curveMTJSolid, True)
                    returnInfo.InterDLJCModule += GetNeedSubArea(tmpCurFace, curveDLJCSolid, True)
                    returnInfo.InterZDModule += GetNeedSubArea(tmpCurFace, curveZDSolid, True)
                    returnInfo.InterJSJModule += GetNeedSubArea(tmpCurFace, curveJSJSolid, True)
                    returnInfo.InterJCLModule += GetNeedSubArea(tmpCurFace, curveJCLSolid, True)
                    returnInfo.InterTXJCModule += GetNeedSubArea(tmpCurFace, curveTXJCSolid, True)
                    returnInfo.InterSBJCModule += GetNeedSubArea(tmpCurFace, curveSBJCSolid, True)
                    returnInfo.InterZMModule += GetNeedSubArea(tmpCurFace, curveZMSolid, True)
                    returnInfo.InterPoleModule += GetNeedSubArea(tmpCurFace, curvePoleSolid, True)
                    returnInfo.InterTWallModule += GetNeedSubArea(tmpCurFace, curveTWallSolid, True)
                    returnInfo.InterGirderModule += GetNeedSubArea(tmpCurFace, curveGirderSolid, True)
                    returnInfo.InterRFQGirderModule += GetNeedSubArea(tmpCurFace, curveRFQGirderSolid, True)
                    returnInfo.InterBoardModule += GetNeedSubArea(tmpCurFace, curveBoardSolid, True)
                    returnInfo.InterStairsLandingModule += GetNeedSubArea(tmpCurFace, curveFBSolid, True)
                    returnInfo.InterLJYModule += GetNeedSubArea(tmpCurFace, curveLJYSolid, True)
                    returnInfo.InterMCDModule += GetNeedSubArea(tmpCurFace, curveMCDSolid, True)
                End If
            Next
        End If

        ' This runs after the loop, so subId already holds what both the initial splits and any
        ' curved-face intersections added. curEle is the class member, not one of this method's
        ' inputs.
        Call AddErrorInfo(curEle, subId, CalcItem)

        ' The fields hold the sums over all faces processed, using the scaled planar areas and the
        ' GetNeedSubArea results as returned.
        Return returnInfo
    End Function

#End Region

End Class
