' Computes how much of one element's mould faces is covered by intersecting components of many
' categories, and sums each category into a GirderModuleInfo; when asked, it also reduces the dt
' faces' area by what covers them. The element's solid is first intersected with every category
' collection in girderInterElem, and both face loops use the intersection and difference lists
' this produces. Planar faces are projected to 2D graphics. Each category's pieces are tagged with
' a priority, GetModuleOverObj separates them, and each resulting piece's area goes to a field
' chosen by priority or by class name. Non-planar faces instead use whole-solid intersection lists
' measured by GetNeedSubArea. The mould loop runs before the dt loop and shares axisInfo, the
' isFirst flag and the lazily built lists with it, while results leave through DtArea,
' col3DCheckId and the errors that AddErrorInfo records at the end.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Microsoft.Win32

Imports CptLib
Imports TJReportData
Imports ElevationLib
Imports System.Math

Imports GraphicsMathLib
Imports CadLib
Imports Graphics2DLib
Imports CommonLib

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "计算模块面模数"

    ''' <summary>
    ''' Sums, per component category, the mould-face area covered by intersecting components. It
    ''' also reduces DtArea by what covers the dt faces and records the ids of every element that
    ''' took area. DtArea and col3DCheckId are accumulated, never reset, so values from earlier
    ''' calls carry over.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea1(ByVal curEle As Element, ByVal isAddDt As Boolean, ByVal mouldFace As Collection, ByVal dtFace As Collection, ByVal girderInterElem As GirderModuleInterElem, _
                                                            ByVal isAddBottom As Boolean, ByVal bottomFace As Face, ByRef DtArea As Double, ByRef col3DCheckId As Collection, _
                                                            ByVal calcItem As String, ByRef isError As Boolean) As GirderModuleInfo
        ' Areas accumulate per category across all mould faces. The object comes back empty when
        ' there are no mould faces. The method returns Nothing, not this object, when any
        ' intersection step sets isError.
        Dim girderInterModule As New GirderModuleInfo

        ' With no mould faces, the method returns before the dt faces are read, so DtArea stays
        ' unchanged even when isAddDt is set.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            ' On this path the girder solid is never extracted and AddErrorInfo is never called.
            ' The caller therefore sees no new ids in col3DCheckId and no error record for curEle.
            Return girderInterModule
        End If

        ' The girder solid is extracted once and is used for every intersection below, both for
        ' the planar-face pieces and for the *All lists.
        Dim girderSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)

        Dim intercol3DCheckId As New Collection()
        ' Each call starts with an empty collection, so AddErrorInfo only receives what was
        ' gathered for curEle. Every intersection helper and every later All-list builder is
        ' handed this same collection.
        Dim errorInfoColl As Collection = New Collection()

        '获取转角YZZ与龙骨的交集和差集信息
        Dim interBodysYZZ As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The inter and differ pair declared here is later passed, with the same priority, to
        ' GetAreaGraphyParam for every planar mould or dt face graphic.
        Dim differBodysYZZ As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The helper call below does not receive this list. It stays empty until the first
        ' non-planar face, when it is replaced by a list built from the whole solid.
        Dim interBodysYZZAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Every category shares errorInfoColl. An early return on isError leaves the method before
        ' AddErrorInfo, so errors collected up to that point are not recorded for this element.
        GetInterAndDiffSolidYZZ(girderSolid, girderInterElem.colInterYZZ, interBodysYZZ, differBodysYZZ, errorInfoColl, isError)
        ' Because isError is checked after every category, a failure stops all later intersection
        ' work. Results already computed for earlier categories are discarded along with the
        ' Nothing return.
        If isError Then Return Nothing

        '过滤龙骨及实体空心部分的交集
        Dim interBodysYZL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZLAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The YZL pieces join the priority-1 group. Their area therefore goes to whichever field
        ' matches the class name looked up for each piece's element, not to a fixed field.
        GetInterAndDiffSolidYZL(girderSolid, girderInterElem.colInterYZL, interBodysYZL, differBodysYZL, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取圈梁与龙骨的交集和差集信息
        Dim interBodysYZQ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZQ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZQAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Like YZZ and YZL, these results are tagged priority 1 later on, so the field they reach
        ' depends on the class-name lookup and not on this list.
        GetInterAndDiffSolidYZQ(girderSolid, girderInterElem.colInterYZQ, interBodysYZQ, differBodysYZQ, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取窗台板与龙骨的交集和差集信息
        Dim interBodysYZB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZBAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The YZB pair is also a priority-1 source and is kept apart from the fixed-field
        ' categories by that shared priority.
        GetInterAndDiffSolidYZB(girderSolid, girderInterElem.colInterYZB, interBodysYZB, differBodysYZB, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取异形阴角条与龙骨的交集和差集信息
        Dim interBodysYZYTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZYTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZYTBAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The YZYTB category has its own intersection helper here. It later uses the generic
        ' GetInterSolid when the whole-solid list is built for non-planar faces.
        GetInterAndDiffSolidYZYTB(girderSolid, girderInterElem.colInterYZYTB, interBodysYZYTB, differBodysYZYTB, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取开口线条与龙骨的交集和差集信息
        Dim interBodysYZKTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZKTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZKTBAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The YZKTB category also uses a dedicated helper in this pass and the generic builder in
        ' the non-planar pass.
        GetInterAndDiffSolidYZKTB(girderSolid, girderInterElem.colInterYZKTB, interBodysYZKTB, differBodysYZKTB, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取开口线条与龙骨的交集和差集信息
        Dim interBodysYZLT As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYZLT As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYZLTAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' YZLT is the last priority-1 source and the first to use the generic
        ' GetInterAndDiffSolid. The helper gets the same girder solid and error collection as the
        ' category-specific ones.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYZLT, interBodysYZLT, differBodysYZLT, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取梯形底角线与龙骨的交集
        Dim interBodysMTJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysMTJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysMTJAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' This category and the following GetInterSolid categories collect intersections only.
        GetInterSolid(girderSolid, girderInterElem.colInterMTJ, interBodysMTJ, differBodysMTJ, errorInfoColl, isError)
        ' From this category onward each category maps to its own priority, 2 through 19, in the
        ' order they appear here. MTJ is priority 2 and feeds interMTJModule.
        If isError Then Return Nothing

        '获取顶上收口条与龙骨的交集
        Dim interBodysDLJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysDLJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysDLJCAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 3 is used for DLJC; the same number must appear as a Case label below for its
        ' area to be counted.
        GetInterSolid(girderSolid, girderInterElem.colInterDLJC, interBodysDLJC, differBodysDLJC, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取缝隙条与龙骨的交集
        Dim interBodysJSJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysJSJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysJSJAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 4, feeding interJSJModule through Case 4.
        GetInterSolid(girderSolid, girderInterElem.colInterJSJ, interBodysJSJ, differBodysJSJ, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取缝隙条与龙骨的交集
        Dim interBodysJCL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysJCL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysJCLAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 5, feeding interJCLModule.
        GetInterSolid(girderSolid, girderInterElem.colInterJCL, interBodysJCL, differBodysJCL, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取填锌铁与龙骨的交集
        Dim interBodysTXJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysTXJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysTXJCAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 6, feeding interTXJCModule.
        GetInterSolid(girderSolid, girderInterElem.colInterTXJC, interBodysTXJC, differBodysTXJC, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取粘贴板条与龙骨的交集
        Dim interBodysSBJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysSBJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysSBJCAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 7, feeding interSBJCModule.
        GetInterSolid(girderSolid, girderInterElem.colInterSBJC, interBodysSBJC, differBodysSBJC, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取砖模与龙骨的交集
        Dim interBodysZM As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysZM As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysZMAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 8, feeding interZMModule.
        GetInterSolid(girderSolid, girderInterElem.colInterZM, interBodysZM, differBodysZM, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取砖柱与龙骨的交集
        Dim interBodysPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysPoleAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 9, feeding interPoleModule.
        GetInterSolid(girderSolid, girderInterElem.colInterPole, interBodysPole, differBodysPole, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取砖柱与龙骨的交集
        Dim interBodysHJD As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysHJD As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysHJDAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' HJD is the only intersection-only category with a dedicated helper, GetInterSolidHJD.
        ' That routine is also used for its whole-solid list later. Its pieces become priority 10.
        GetInterSolidHJD(girderSolid, girderInterElem.colInterHJD, interBodysHJD, differBodysHJD, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取砖柱与龙骨的交集
        Dim interBodysTWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysTWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysTWallAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 11, feeding interTWallModule.
        GetInterSolid(girderSolid, girderInterElem.colInterTWall, interBodysTWall, differBodysTWall, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨与龙骨的交集
        Dim interBodysGirder1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysGirder1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysGirder1All As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Girder1 collects intersections only and becomes priority 12, which it shares with
        ' Girder2.
        GetInterSolid(girderSolid, girderInterElem.colInterGirder1, interBodysGirder1, differBodysGirder1, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨与龙骨的交集和差集信息
        Dim interBodysGirder2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysGirder2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysGirder2All As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Girder2 computes both lists here, but later only differBodysGirder2 reaches
        ' GetAreaGraphyParam, through the overload without an intersection list.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterGirder2, interBodysGirder2, differBodysGirder2, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取瓷板与龙骨的交集和差集信息
        Dim interBodysBoard As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysBoard As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysBoardAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Board uses priority 13 and the generic intersect-and-difference helper.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterBoard, interBodysBoard, differBodysBoard, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨和填芯泰柱子和填芯石膏板与龙骨的交集和差集信息
        Dim interBodysTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysTYTGAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 14, feeding interTYTGModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterTYTG, interBodysTYTG, differBodysTYTG, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨和阴线与阳角线的交集和差集信息
        Dim interBodysYX As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYX As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYXAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 15, feeding interYXModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYX, interBodysYX, differBodysYX, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨和阳叶片的交集和差集信息
        Dim interBodysYP As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysYP As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysYPAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 16, feeding interYPModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYP, interBodysYP, differBodysYP, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取龙骨和粱加阴角的交集和差集信息
        Dim interBodysLJY As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysLJY As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysLJYAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Priority 17, feeding interLJYModule. It is the last category before the two stair
        ' categories.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterLJY, interBodysLJY, differBodysLJY, errorInfoColl, isError)
        If isError Then Return Nothing

        '获取楼梯和龙骨的交集和差集信息
        Dim interBodysStairs As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysStairs As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysStairsAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Stairs use their own intersection routine. Stair landings below use the generic one.
        GetInterAndDiffSolidStair(girderSolid, girderInterElem.colInterStairs, interBodysStairs, differBodysStairs, errorInfoColl, isError)
        ' Stairs become priority 18. Their whole-solid list for non-planar faces is built with the
        ' generic GetInterSolid instead of the stair-specific helper used here.
        If isError Then Return Nothing

        '问题：楼梯平台只有模数面没有投影面
        '获取楼梯和龙骨的交集和差集信息
        Dim interBodysStairsLanding As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim differBodysStairsLanding As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBodysStairsLandingAll As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Stair landings are priority 19, the highest number used. The Select Case below stops at
        ' 19, so a new category needs both a new number and a new Case.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterStairsLanding, interBodysStairsLanding, differBodysStairsLanding, errorInfoColl, isError)
        If isError Then Return Nothing

        ' These values are overwritten for each face by GetRelativeCoordinate. axisInfo is a
        ' single instance refilled per face, so GetAreaGraphyParam always receives the current
        ' face's axes.
        Dim lineX As Line = Nothing, lineY As Line = Nothing, originPt As XYZ = Nothing, vectorX As XYZ = Nothing, vectorY As XYZ = Nothing
        Dim xRef As Double = 0, yRef As Double = 0
        ' xyzRef is passed into every GetRelativeCoordinate call and copied into axisInfo
        ' afterwards.
        Dim xyzRef As String = DownDirection
        ' A face whose coordinate system cannot be built leaves through Continue For before it
        ' writes to axisInfo. The stale axes it leaves behind are never used, because that face is
        ' not converted either.
        Dim axisInfo As New MTJClass.AxisInformation
        ' The *All lists are built lazily, only when the first non-planar face appears, because
        ' rectangular planar faces never need them. The flag is shared with the dt-face loop and
        ' never reset, so lists built in the mould-face loop are reused there.
        Dim isFirst As Boolean = True

        ' Each item of the untyped Collection is cast to Face as the loop reads it. An entry of
        ' any other type raises an InvalidCastException here.
        For Each obj As Face In mouldFace
            ' The flag is reset for each face so one horizontal face does not mark the next. It is
            ' computed for every face, but only the planar branch reads it.
            Dim isLineCase As Boolean = False
            ' A normal Z within PRECISION of +1 or -1 marks a horizontal face. Such faces go
            ' through the transform overload that takes no axisInfo. The normal is sampled once at
            ' the UV midpoint.
            If (Abs(obj.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) OrElse (Abs(obj.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                ' For example, a normal of (0, 0, -1) gives |-1 + 1| = 0, so the face counts as
                ' horizontal. A normal of (0, 0.6, 0.8) gives |0.8 - 1| = 0.2, which counts only
                ' if PRECISION exceeds 0.2.
                isLineCase = True
            End If


            ' The bottom face is skipped unless isAddBottom is set, so it adds nothing to any
            ' category.
            If isAddBottom OrElse Not obj.Equals(bottomFace) Then

                ' Planar faces take the 2D overlap route. Any other face type, such as a
                ' cylindrical or ruled face, skips projection and falls to the branch that
                ' measures the whole-solid lists with GetNeedSubArea.
                If TypeOf obj Is PlanarFace Then

                    '获取面的相对坐标系以及相对坐标系中X,Y向单位长度
                    If CalcGeometry3D.GetRelativeCoordinate(obj, lineX, lineY, originPt, vectorX, vectorY, xyzRef) = True Then
                        ' These five assignments copy the values that GetRelativeCoordinate just
                        ' produced for this face. The copy has to happen before
                        ' TransformFaceToAreaGraphy and GetAreaGraphyParam read axisInfo.
                        axisInfo.axisX = lineX
                        axisInfo.axisY = lineY
                        axisInfo.originPt = originPt
                        axisInfo.vectorX = vectorX
                        axisInfo.vectorY = vectorY
                        ' xRef and yRef stay 0 throughout this method. Only the line, origin,
                        ' vector and xyzRef values change per face.
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef
                    Else
                        ' A face whose relative coordinate system cannot be built is skipped and
                        ' contributes nothing to any category.
                        Continue For
                    End If

                    '将模数面转化到二维模式; 在此执行转化的目的：通过转化获取不规则物体在当前实体上的投影。
                    Dim graphyArr() As GraphicsWithHole = Nothing
                    ' Horizontal faces are converted without the relative axes. All other faces
                    ' use axisInfo to project into the face plane.
                    If isLineCase Then
                        ' This overload receives no axisInfo, so the graphics of a horizontal face
                        ' depend on the face alone. axisInfo is still handed to GetAreaGraphyParam
                        ' together with isLineCase.
                        CalcTransform.TransformFaceToAreaGraphy(obj, graphyArr)
                    Else
                        ' Here the graphics are expressed in the face's relative axes. The same
                        ' filled axisInfo must therefore go unchanged to every GetAreaGraphyParam
                        ' call for this face.
                        CalcTransform.TransformFaceToAreaGraphy(obj, axisInfo, graphyArr)
                    End If

                    ' A face that yields no 2D graphics subtracts nothing.
                    If graphyArr IsNot Nothing Then
                        ' One face can yield several graphics, each possibly with holes. Each
                        ' graphic is handled independently, and its pieces add into the same
                        ' girderInterModule fields, so areas from all graphics of all faces sum.
                        For Each mouldGraphy As GraphicsWithHole In graphyArr

                            Dim planarFaceMouldAreaAll As List(Of BasicOverObjClass1) = Nothing

                            ' Priority 1 groups seven categories that are split later by component
                            ' class name. Priorities 2 to 19 each map to one field in the Select
                            ' Case below, so any new category needs a matching Case.
                            ' planarFaceMouldAreaAll starts as Nothing for each graphic, so it
                            ' only holds the pieces found on this graphic.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZZ, interBodysYZZ, axisInfo, 1, planarFaceMouldAreaAll)
                            ' Every call gets the same graphic, face, line flag and axes; only the
                            ' category lists and the priority change. As a result, each piece in
                            ' the shared list carries the priority of the category it came from.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZL, interBodysYZL, axisInfo, 1, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZQ, interBodysYZQ, axisInfo, 1, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZB, interBodysYZB, axisInfo, 1, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZYTB, interBodysYZYTB, axisInfo, 1, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZKTB, interBodysYZKTB, axisInfo, 1, planarFaceMouldAreaAll)
                            ' YZLT closes the priority-1 group. The seven calls tagged 1 all merge
                            ' into one pool, which the class-name lookup splits later.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYZLT, interBodysYZLT, axisInfo, 1, planarFaceMouldAreaAll)
                            ' Each priority passed from here on must equal a Case label below. For
                            ' example, the 8 passed for ZM lands in interZMModule through Case 8.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysMTJ, interBodysMTJ, axisInfo, 2, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysDLJC, interBodysDLJC, axisInfo, 3, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysJSJ, interBodysJSJ, axisInfo, 4, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysJCL, interBodysJCL, axisInfo, 5, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysTXJC, interBodysTXJC, axisInfo, 6, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysSBJC, interBodysSBJC, axisInfo, 7, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysZM, interBodysZM, axisInfo, 8, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysPole, interBodysPole, axisInfo, 9, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysHJD, interBodysHJD, axisInfo, 10, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysTWall, interBodysTWall, axisInfo, 11, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysGirder1, interBodysGirder1, axisInfo, 12, planarFaceMouldAreaAll)
                            ' This call uses the overload without an intersection list, so only
                            ' differBodysGirder2 is passed. It is tagged with priority 12, the
                            ' same as Girder1.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysGirder2, axisInfo, 12, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysBoard, interBodysBoard, axisInfo, 13, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysTYTG, interBodysTYTG, axisInfo, 14, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYX, interBodysYX, axisInfo, 15, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysYP, interBodysYP, axisInfo, 16, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysLJY, interBodysLJY, axisInfo, 17, planarFaceMouldAreaAll)
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysStairs, interBodysStairs, axisInfo, 18, planarFaceMouldAreaAll)
                            ' Landings use priority 19, the last Case. After this call,
                            ' planarFaceMouldAreaAll holds every piece found on this graphic
                            ' across all categories.
                            GetAreaGraphyParam(mouldGraphy, obj, isLineCase, differBodysStairsLanding, interBodysStairsLanding, axisInfo, 19, planarFaceMouldAreaAll)

                            ' When no component overlaps this graphic, nothing is subtracted and
                            ' no id is recorded.
                            If Not planarFaceMouldAreaAll Is Nothing AndAlso planarFaceMouldAreaAll.Count <> 0 Then
                                ' The wrapper holds the whole graphic. GetModuleOverObj compares
                                ' it against every collected piece to separate the parts.
                                Dim planarFaceMouldArea As New BasicOverObjClass1
                                ' Priority 0 marks the mould graphic itself and keeps it apart
                                ' from the component priorities 1 to 19.
                                planarFaceMouldArea.priority = 0
                                planarFaceMouldArea.obj = mouldGraphy

                                ' GetModuleOverObj fills this list, which starts as Nothing. Its
                                ' items are BasicOverObjClass, not BasicOverObjClass1, and each
                                ' carries the obj, priority and id used in the loop below.
                                Dim resultListOutSide As List(Of BasicOverObjClass) = Nothing
                                '方法：排除掉公共部分
                                GetModuleOverObj(planarFaceMouldArea, planarFaceMouldAreaAll, resultListOutSide)
                                ' If GetModuleOverObj yields nothing, this graphic adds no area
                                ' and records no ids, even though pieces were collected.
                                If Not resultListOutSide Is Nothing AndAlso resultListOutSide.Count <> 0 Then
                                    ' Each result is one area piece. Its obj gives the area, its
                                    ' priority picks the field, and its id is the element id that
                                    ' goes into col3DCheckId.
                                    For Each basicOverObj As BasicOverObjClass In resultListOutSide

                                        ' CalcArea / 1000 / 1000 brings the area into the unit
                                        ' that GetNeedSubArea returns, because both feed the same
                                        ' girderInterModule fields. For example, a CalcArea of
                                        ' 1500000 gives 1.5.
                                        Dim areaOut As Double = basicOverObj.obj.CalcArea() / 1000.0 / 1000.0
                                        ' A result whose priority is 0 or above 19 matches no Case
                                        ' and adds no area, but its id is still recorded in
                                        ' col3DCheckId below.
                                        Select Case basicOverObj.priority

                                            Case 1
                                                ' Priority-1 pieces are classified by the component
                                                ' class name of their element. A name outside the
                                                ' listed ones adds nothing to any field, although
                                                ' its id is still recorded below.
                                                Dim graphyType As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(basicOverObj.id)), m_doc)
                                                ' basicOverObj.id is resolved to an Element through
                                                ' m_doc, so the id has to name an element in that
                                                ' document. The names are compared as exact strings.
                                                If graphyType = "龙骨" Then

                                                    ' A piece lands here only when its element's class
                                                    ' name matches, whichever priority-1 list it came
                                                    ' from.
                                                    girderInterModule.interYZLModule += areaOut
                                                ElseIf graphyType = "圈梁" OrElse graphyType = "圈梁过梁" Then

                                                    ' Both names in this test add into the same
                                                    ' interYZQModule field.
                                                    girderInterModule.interYZQModule += areaOut
                                                ElseIf graphyType = "女儿墙泛水" Then

                                                    ' No category list is dedicated to this field, and
                                                    ' the non-planar branch has no GetNeedSubArea line
                                                    ' for it. It grows only when a priority-1 piece on a
                                                    ' planar face has this class name.
                                                    girderInterModule.interYZNEQModule += areaOut
                                                ElseIf graphyType = "窗台板" Then

                                                    girderInterModule.interYZBModule += areaOut
                                                ElseIf graphyType = "阴阳角条" Then

                                                    girderInterModule.interYZYTBModule += areaOut
                                                ElseIf graphyType = "开口线条" Then

                                                    girderInterModule.interYZKTBModule += areaOut
                                                ElseIf graphyType = "转角" Then

                                                    ' A piece from the YZZ list need not land in
                                                    ' interYZZModule. The field is chosen by the
                                                    ' looked-up class name, so a YZZ piece whose element
                                                    ' reports another listed name goes to that field.
                                                    girderInterModule.interYZZModule += areaOut
                                                ElseIf graphyType = "梁垫" Then

                                                    ' On non-planar faces interYZLTModule is fed
                                                    ' straight from the YZLT whole-solid list. Here it
                                                    ' depends only on the class name.
                                                    girderInterModule.interYZLTModule += areaOut
                                                End If

                                            ' From here on each case adds the whole piece to one
                                            ' fixed field without any name lookup.
                                            Case 2
                                                girderInterModule.interMTJModule += areaOut

                                            Case 3
                                                girderInterModule.interDLJCModule += areaOut

                                            Case 4
                                                girderInterModule.interJSJModule += areaOut

                                            Case 5
                                                girderInterModule.interJCLModule += areaOut

                                            Case 6
                                                girderInterModule.interTXJCModule += areaOut

                                            Case 7
                                                girderInterModule.interSBJCModule += areaOut

                                            Case 8
                                                girderInterModule.interZMModule += areaOut

                                            Case 9
                                                girderInterModule.interPoleModule += areaOut

                                            Case 10
                                                girderInterModule.interHJDModule += areaOut

                                            Case 11
                                                girderInterModule.interTWallModule += areaOut

                                            ' Both girder lists report priority 12, so they land
                                            ' in the same field.
                                            Case 12
                                                girderInterModule.interGirderModule += areaOut

                                            Case 13
                                                girderInterModule.interBoardModule += areaOut

                                            Case 14
                                                girderInterModule.interTYTGModule += areaOut

                                            Case 15
                                                girderInterModule.interYXModule += areaOut

                                            Case 16
                                                girderInterModule.interYPModule += areaOut

                                            Case 17
                                                girderInterModule.interLJYModule += areaOut

                                            Case 18
                                                girderInterModule.interStairsModule += areaOut

                                            Case 19
                                                ' The stair-landing field is reached only through
                                                ' priority 19, the value passed for the landing
                                                ' lists above.
                                                girderInterModule.interStairsLandingModule += areaOut

                                        End Select

                                        ' The Contains check is required because VB Collection.Add
                                        ' throws on a duplicate key. The same element can be cut
                                        ' from several faces or graphics and must be recorded
                                        ' once.
                                        If Not col3DCheckId.Contains(basicOverObj.id.ToString) Then
                                            '未进行增加面积，计算完成后需要进行修减的基本模型添加到返回列表中，用于记录当前墙面中，哪些3D族实例已经计算过面积
                                            col3DCheckId.Add(basicOverObj.id, basicOverObj.id.ToString)
                                        End If

                                    Next
                                End If
                            End If
                        Next

                    End If
                Else
                    '龙骨模型的求交，只考虑模数面是矩形的情况
                    If isFirst = True Then
                        ' The *All lists are built from the whole girder solid, not from one face.
                        ' GetNeedSubArea then measures what lies on the given face. They are
                        ' computed once and reused for every later non-planar face.
                        interBodysYZZAll = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, errorInfoColl, False)
                        ' These builders return a list and take False as their last argument. They
                        ' are given no isError, so nothing in this block can trigger the early
                        ' Nothing return, and whatever they put into errorInfoColl is recorded at
                        ' the end.
                        interBodysYZLAll = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, errorInfoColl, False)
                        interBodysYZQAll = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, errorInfoColl, False)
                        interBodysYZBAll = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, errorInfoColl, False)
                        interBodysYZYTBAll = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, errorInfoColl, False)
                        interBodysYZKTBAll = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, errorInfoColl, False)
                        ' The YZLT whole-solid list comes from the generic intersection-only
                        ' builder. An All list holds intersections only, with no difference part.
                        interBodysYZLTAll = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, errorInfoColl, False)
                        interBodysMTJAll = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, errorInfoColl, False)
                        interBodysDLJCAll = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, errorInfoColl, False)
                        interBodysJSJAll = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, errorInfoColl, False)
                        interBodysJCLAll = GetInterSolid(girderInterElem.colInterJCL, girderSolid, errorInfoColl, False)
                        interBodysTXJCAll = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, errorInfoColl, False)
                        interBodysSBJCAll = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, errorInfoColl, False)
                        interBodysZMAll = GetInterSolid(girderInterElem.colInterZM, girderSolid, errorInfoColl, False)
                        interBodysPoleAll = GetInterSolid(girderInterElem.colInterPole, girderSolid, errorInfoColl, False)
                        ' HJD keeps its dedicated routine here as well, matching the first pass.
                        interBodysHJDAll = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, errorInfoColl, False)
                        interBodysTWallAll = GetInterSolid(girderInterElem.colInterTWall, girderSolid, errorInfoColl, False)
                        interBodysGirder1All = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, errorInfoColl, False)
                        ' Girder2 gets a full intersection list here, whereas the planar route
                        ' uses only its difference list.
                        interBodysGirder2All = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, errorInfoColl, False)
                        interBodysBoardAll = GetInterSolid(girderInterElem.colInterBoard, girderSolid, errorInfoColl, False)
                        interBodysTYTGAll = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, errorInfoColl, False)
                        interBodysYXAll = GetInterSolid(girderInterElem.colInterYX, girderSolid, errorInfoColl, False)
                        interBodysYPAll = GetInterSolid(girderInterElem.colInterYP, girderSolid, errorInfoColl, False)
                        interBodysLJYAll = GetInterSolid(girderInterElem.colInterLJY, girderSolid, errorInfoColl, False)
                        ' Stairs use the generic builder here instead of the stair-specific helper
                        ' from the first pass.
                        interBodysStairsAll = GetInterSolid(girderInterElem.colInterStairs, girderSolid, errorInfoColl, False)
                        interBodysStairsLandingAll = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, errorInfoColl, False)

                        isFirst = False
                    End If

                    ' Each call measures one category's whole-solid list on this face, with True
                    ' passed every time. No GetModuleOverObj step runs between categories here,
                    ' and this branch records no ids in col3DCheckId.
                    girderInterModule.interYZZModule += GetNeedSubArea(obj, interBodysYZZAll, True)
                    girderInterModule.interYZLModule += GetNeedSubArea(obj, interBodysYZLAll, True)
                    girderInterModule.interYZQModule += GetNeedSubArea(obj, interBodysYZQAll, True)
                    girderInterModule.interYZBModule += GetNeedSubArea(obj, interBodysYZBAll, True)
                    girderInterModule.interYZYTBModule += GetNeedSubArea(obj, interBodysYZYTBAll, True)
                    girderInterModule.interYZKTBModule += GetNeedSubArea(obj, interBodysYZKTBAll, True)
                    ' For non-planar faces interYZLTModule comes straight from the YZLT list. On
                    ' planar faces it comes from the class-name lookup.
                    girderInterModule.interYZLTModule += GetNeedSubArea(obj, interBodysYZLTAll, True)
                    girderInterModule.interMTJModule += GetNeedSubArea(obj, interBodysMTJAll, True)
                    girderInterModule.interDLJCModule += GetNeedSubArea(obj, interBodysDLJCAll, True)
                    girderInterModule.interJSJModule += GetNeedSubArea(obj, interBodysJSJAll, True)
                    girderInterModule.interJCLModule += GetNeedSubArea(obj, interBodysJCLAll, True)
                    girderInterModule.interTXJCModule += GetNeedSubArea(obj, interBodysTXJCAll, True)
                    girderInterModule.interSBJCModule += GetNeedSubArea(obj, interBodysSBJCAll, True)
                    girderInterModule.interZMModule += GetNeedSubArea(obj, interBodysZMAll, True)
                    girderInterModule.interPoleModule += GetNeedSubArea(obj, interBodysPoleAll, True)
                    girderInterModule.interHJDModule += GetNeedSubArea(obj, interBodysHJDAll, True)
                    ' The fields filled here are the ones the planar Select Case reaches through
                    ' priorities 2 to 11, so both routes add into the same totals.
                    girderInterModule.interTWallModule += GetNeedSubArea(obj, interBodysTWallAll, True)

                    ' The two girder lists add into one field, which matches the shared priority
                    ' 12 used for planar faces.
                    girderInterModule.interGirderModule += GetNeedSubArea(obj, interBodysGirder1All, True)
                    girderInterModule.interGirderModule += GetNeedSubArea(obj, interBodysGirder2All, True)

                    girderInterModule.interBoardModule += GetNeedSubArea(obj, interBodysBoardAll, True)
                    girderInterModule.interTYTGModule += GetNeedSubArea(obj, interBodysTYTGAll, True)
                    girderInterModule.interYXModule += GetNeedSubArea(obj, interBodysYXAll, True)
                    girderInterModule.interYPModule += GetNeedSubArea(obj, interBodysYPAll, True)
                    girderInterModule.interLJYModule += GetNeedSubArea(obj, interBodysLJYAll, True)
                    girderInterModule.interStairsModule += GetNeedSubArea(obj, interBodysStairsAll, True)
                    ' interYZNEQModule has no line here, so non-planar faces add nothing to it.
                    girderInterModule.interStairsLandingModule += GetNeedSubArea(obj, interBodysStairsLandingAll, True)

                End If

            End If
        Next

        ' The dt faces are processed only when isAddDt is set. Each face first adds its full area,
        ' then has its covered parts subtracted.
        If isAddDt AndAlso Not dtFace Is Nothing AndAlso dtFace.Count > 0 Then
            ' Only this loop changes DtArea. The per-category fields of girderInterModule are left
            ' as the mould loop set them.
            For Each dtFaceItem As Face In dtFace

                ' DtArea is kept in square millimetres. Face.Area is in square feet, so it is
                ' scaled by 304.8 * 304.8; for example, a 2 ft² face adds 185806.08. The full face
                ' area is added before the bottom-face and planarity checks below, so a face those
                ' checks skip still counts in full here.
                DtArea += dtFaceItem.Area * 304.8 * 304.8

                ' The dt loop uses its own flag with the same normal-Z test. For example, a face
                ' with normal (0, 0, 1) gives |1 - 1| = 0 and is treated as horizontal.
                Dim isLineCase2 As Boolean = False
                If (Abs(dtFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) OrElse (Abs(dtFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                    isLineCase2 = True
                End If

                ' The bottom-face rule matches the mould-face loop, but here the face's area has
                ' already been added to DtArea above.
                If isAddBottom OrElse Not dtFaceItem.Equals(bottomFace) Then

                    ' A non-planar dt face skips projection and is netted through GetNeedSubArea
                    ' in the Else branch.
                    If TypeOf dtFaceItem Is PlanarFace Then

                        '获取面的相对坐标系以及相对坐标系中X,Y向单位长度
                        If CalcGeometry3D.GetRelativeCoordinate(dtFaceItem, lineX, lineY, originPt, vectorX, vectorY, xyzRef) = True Then
                            ' The same axisInfo is refilled here, overwriting whatever the last
                            ' mould face left in it, before any dt-face conversion reads it.
                            axisInfo.axisX = lineX
                            axisInfo.axisY = lineY
                            axisInfo.originPt = originPt
                            axisInfo.vectorX = vectorX
                            axisInfo.vectorY = vectorY
                            axisInfo.yRef = yRef
                            axisInfo.xRef = xRef
                            axisInfo.xyzRef = xyzRef
                        Else
                            ' A dt face without a relative coordinate system keeps its full area
                            ' in DtArea, because nothing is subtracted for it.
                            Continue For
                        End If


                        '将模数面转化到二维模式; 在此执行转化的目的：通过转化获取不规则物体在当前实体上的投影。
                        Dim graphyArr() As GraphicsWithHole = Nothing
                        ' Horizontal dt faces use the overload without axes, as in the mould-face
                        ' loop.
                        If isLineCase2 Then
                            ' With the axis-free overload, the graphic depends only on the dt face
                            ' itself, as in the mould loop.
                            CalcTransform.TransformFaceToAreaGraphy(dtFaceItem, graphyArr)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(dtFaceItem, axisInfo, graphyArr)
                        End If

                        ' When conversion yields no graphics, nothing is subtracted and the face's
                        ' full area stays in DtArea.
                        If graphyArr IsNot Nothing Then
                            For Each mouldGraphy As GraphicsWithHole In graphyArr

                                Dim planarFaceMouldAreaAll As List(Of BasicOverObjClass1) = Nothing

                                ' The inter and differ lists built at the top of the method are
                                ' reused unchanged. Dt faces are therefore tested against the same
                                ' components as the mould faces, with the same priorities.
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZZ, interBodysYZZ, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZL, interBodysYZL, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZQ, interBodysYZQ, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZB, interBodysYZB, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZYTB, interBodysYZYTB, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZKTB, interBodysYZKTB, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYZLT, interBodysYZLT, axisInfo, 1, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysMTJ, interBodysMTJ, axisInfo, 2, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysDLJC, interBodysDLJC, axisInfo, 3, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysJSJ, interBodysJSJ, axisInfo, 4, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysJCL, interBodysJCL, axisInfo, 5, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysTXJC, interBodysTXJC, axisInfo, 6, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysSBJC, interBodysSBJC, axisInfo, 7, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysZM, interBodysZM, axisInfo, 8, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysPole, interBodysPole, axisInfo, 9, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysHJD, interBodysHJD, axisInfo, 10, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysTWall, interBodysTWall, axisInfo, 11, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysGirder1, interBodysGirder1, axisInfo, 12, planarFaceMouldAreaAll)
                                ' Girder2 again uses the overload that takes only its difference
                                ' list, tagged with priority 12.
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysGirder2, axisInfo, 12, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysBoard, interBodysBoard, axisInfo, 13, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysTYTG, interBodysTYTG, axisInfo, 14, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYX, interBodysYX, axisInfo, 15, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysYP, interBodysYP, axisInfo, 16, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysLJY, interBodysLJY, axisInfo, 17, planarFaceMouldAreaAll)
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysStairs, interBodysStairs, axisInfo, 18, planarFaceMouldAreaAll)
                                ' The priorities still have to be passed even though this loop
                                ' ignores them when subtracting, because GetModuleOverObj receives
                                ' the full tagged list.
                                GetAreaGraphyParam(mouldGraphy, dtFaceItem, isLineCase2, differBodysStairsLanding, interBodysStairsLanding, axisInfo, 19, planarFaceMouldAreaAll)


                                ' When nothing overlaps this graphic, DtArea keeps the face's full
                                ' area.
                                If Not planarFaceMouldAreaAll Is Nothing AndAlso planarFaceMouldAreaAll.Count <> 0 Then

                                    Dim planarFaceMouldArea As New BasicOverObjClass1
                                    ' Priority 0 again marks the face graphic itself, as in the
                                    ' mould loop.
                                    planarFaceMouldArea.priority = 0
                                    planarFaceMouldArea.obj = mouldGraphy

                                    Dim resultListOutSide As List(Of BasicOverObjClass) = Nothing
                                    '方法：排除掉公共部分
                                    GetModuleOverObj(planarFaceMouldArea, planarFaceMouldAreaAll, resultListOutSide)
                                    ' An empty result leaves DtArea unchanged for this graphic.
                                    If Not resultListOutSide Is Nothing AndAlso resultListOutSide.Count <> 0 Then
                                        For Each basicOverObj As BasicOverObjClass In resultListOutSide
                                            ' CalcArea is used undivided here because DtArea holds
                                            ' the unit that the main loop divides by 1000 * 1000.
                                            ' Every covered piece is subtracted whatever its
                                            ' priority, so the dt faces have no per-category
                                            ' split.
                                            Dim areaOut As Double = basicOverObj.obj.CalcArea()
                                            ' For example, a 2 ft² dt face first adds 185806.08. A
                                            ' covered piece with CalcArea 50000 then brings that
                                            ' face's share of DtArea down to 135806.08.
                                            DtArea -= areaOut

                                            ' An id already recorded from the mould faces is not
                                            ' added again, for the same duplicate-key reason.
                                            If Not col3DCheckId.Contains(basicOverObj.id.ToString) Then
                                                '未进行增加面积，计算完成后需要进行修减的基本模型添加到返回列表中，用于记录当前墙面中，哪些3D族实例已经计算过面积
                                                col3DCheckId.Add(basicOverObj.id, basicOverObj.id.ToString)
                                            End If

                                        Next
                                    End If
                                End If
                            Next
                        End If
                    Else
                        '龙骨模型的求交，只考虑模数面是矩形的情况
                        If isFirst = True Then
                            ' This block runs only if no non-planar mould face already built the
                            ' lists.
                            interBodysYZZAll = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, errorInfoColl, False)
                            ' The builders and arguments are the same as in the mould loop, so the
                            ' lists are identical whichever loop builds them first.
                            interBodysYZLAll = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, errorInfoColl, False)
                            interBodysYZQAll = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, errorInfoColl, False)
                            interBodysYZBAll = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, errorInfoColl, False)
                            interBodysYZYTBAll = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, errorInfoColl, False)
                            interBodysYZKTBAll = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, errorInfoColl, False)
                            interBodysYZLTAll = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, errorInfoColl, False)
                            interBodysMTJAll = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, errorInfoColl, False)
                            interBodysDLJCAll = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, errorInfoColl, False)
                            interBodysJSJAll = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, errorInfoColl, False)
                            interBodysJCLAll = GetInterSolid(girderInterElem.colInterJCL, girderSolid, errorInfoColl, False)
                            interBodysTXJCAll = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, errorInfoColl, False)
                            interBodysSBJCAll = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, errorInfoColl, False)
                            interBodysZMAll = GetInterSolid(girderInterElem.colInterZM, girderSolid, errorInfoColl, False)
                            interBodysPoleAll = GetInterSolid(girderInterElem.colInterPole, girderSolid, errorInfoColl, False)
                            interBodysHJDAll = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, errorInfoColl, False)
                            interBodysTWallAll = GetInterSolid(girderInterElem.colInterTWall, girderSolid, errorInfoColl, False)
                            interBodysGirder1All = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, errorInfoColl, False)
                            ' Girder2's whole-solid list comes from the generic builder, as in the
                            ' mould loop.
                            interBodysGirder2All = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, errorInfoColl, False)
                            interBodysBoardAll = GetInterSolid(girderInterElem.colInterBoard, girderSolid, errorInfoColl, False)
                            interBodysTYTGAll = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, errorInfoColl, False)
                            interBodysYXAll = GetInterSolid(girderInterElem.colInterYX, girderSolid, errorInfoColl, False)
                            interBodysYPAll = GetInterSolid(girderInterElem.colInterYP, girderSolid, errorInfoColl, False)
                            interBodysLJYAll = GetInterSolid(girderInterElem.colInterLJY, girderSolid, errorInfoColl, False)
                            interBodysStairsAll = GetInterSolid(girderInterElem.colInterStairs, girderSolid, errorInfoColl, False)
                            interBodysStairsLandingAll = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, errorInfoColl, False)

                            isFirst = False
                        End If

                        ' GetNeedSubArea returns values in the same unit the main loop stores in
                        ' girderInterModule, which is CalcArea / 1000 / 1000. They are scaled back
                        ' by 1000 * 1000 to match DtArea; for example, 0.25 becomes 250000.
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZZAll, True) * 1000 * 1000
                        ' Each category's covered area is subtracted on its own, with no
                        ' GetModuleOverObj step between categories. Non-planar dt faces also
                        ' record no ids in col3DCheckId.
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZLAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZQAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZBAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZYTBAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZKTBAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYZLTAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysMTJAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysDLJCAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysJSJAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysJCLAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysTXJCAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysSBJCAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysZMAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysPoleAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysHJDAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysTWallAll, True) * 1000 * 1000
                        ' Both girder lists are subtracted one after the other, mirroring the two
                        ' additions into interGirderModule in the mould loop.
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysGirder1All, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysGirder2All, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysBoardAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysTYTGAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYXAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysYPAll, True) * 1000 * 1000
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysLJYAll, True) * 1000 * 1000
                        ' Stairs and landings are subtracted separately, each from its own
                        ' whole-solid list built by the generic builder.
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysStairsAll, True) * 1000 * 1000

                        ' After this, DtArea holds every dt face's area minus all covered parts.
                        ' It can reach zero or below if the pieces overlap the face fully.
                        DtArea -= GetNeedSubArea(dtFaceItem, interBodysStairsLandingAll, True) * 1000 * 1000

                    End If

                End If

            Next
        End If

        '记录错误信息
        AddErrorInfo(curEle, errorInfoColl, calcItem)

        ' Errors are recorded only on this path. Callers get per-category areas in the
        ' GetNeedSubArea unit.
        Return girderInterModule
    End Function

#End Region

End Class
