' Measures how much of one face of a girder element is covered by each category of neighbouring
' element, recording each category's overlap area separately. The element's solid is first cut
' against every collection in GirderModuleInterElem, and the method stops with Nothing as soon as
' a helper raises isError. A planar face is turned into 2D outlines, each outline is overlaid with
' priority-tagged intersection solids, and the resolved pieces are summed by priority into a
' GirderModuleInfo. Any other face type asks GetNeedSubArea for each category directly. All
' helpers share colATPC2, which finally goes to AddErrorInfo, and each overlapping element id is
' recorded once in col3DCheckId.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports DevExpress.XtraSplashScreen
Imports ElevationLib
Imports ProjectCommonLib
Imports Result = Autodesk.Revit.UI.Result
Imports ProjectXMLCommonLib
Imports UIFramework

Partial Public Class GriderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Returns per-category covered areas for curface. It returns a new, unfilled GirderModuleInfo
    ''' when the face is missing or cannot be mapped, and Nothing when any intersection helper
    ''' reports an error. The four isDed flags reach only the colInterTWall step. col3DCheckId is
    ''' ByRef and is only ever appended to, so ids gathered by the caller in earlier calls stay in
    ''' it. calcItem is used only for the final error record.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea1(ByVal curEle As Element, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedParallel3 As Boolean, isDedUnparallel As Boolean, curface As Face, girderInterElem As GirderModuleInterElem,
                                                        ByRef col3DCheckId As Collection, calcItem As String,
                                                        ByRef isError As Boolean) As GirderModuleInfo
        ' Created before any check so that the early exits for a missing face or an unmappable
        ' planar face still hand back an object; only the isError exits return Nothing.
        Dim girderModuleInfo As GirderModuleInfo = New GirderModuleInfo
        ' A missing face returns at once, before the element's solid is extracted and before
        ' colATPC2 or col3DCheckId are touched.
        If curface Is Nothing Then
            Return girderModuleInfo
        End If

        ' This one solid is the base body cut against every category below; each helper receives
        ' the same oldSolid, so each category is measured against the whole element rather than
        ' against what earlier categories left.
        Dim oldSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
        ' Shared accumulator handed to every intersection helper in both branches and finally to
        ' AddErrorInfo; this method never reads it itself.
        Dim colATPC2 As Collection = New Collection
        '处理施工缝碰撞体
        Dim interSolidYZZ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZZ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZZ1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The trailing ...1 list filled here is what the planar branch later overlays on the face.
        ' isError is tested right after the call. Every category below repeats this pattern,
        ' differing only in the source collection and, for some, the helper used.
        GetInterAndDiffSolidYZZ(oldSolid, girderInterElem.colInterYZZ, diffSolidYZZ, interSolidYZZ1, colATPC2, isError)
        ' An error aborts the whole face with Nothing rather than an empty GirderModuleInfo, so
        ' callers must check for Nothing; AddErrorInfo is not reached on this path.
        If isError = True Then
            Return Nothing
        End If
        '处理伸缩缝碰撞体
        Dim interSolidYZL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZL1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' colInterYZL has its own helper, as do colInterYZZ above and colInterYZQ, colInterYZB,
        ' colInterYZYTB and colInterYZKTB below, instead of the generic GetInterAndDiffSolid.
        GetInterAndDiffSolidYZL(oldSolid, girderInterElem.colInterYZL, diffSolidYZL, interSolidYZL1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理圈梁碰撞体
        Dim interSolidYZQ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZQ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZQ1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(oldSolid, girderInterElem.colInterYZQ, diffSolidYZQ, interSolidYZQ1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理bool砌体
        Dim interSolidYZB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZB1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(oldSolid, girderInterElem.colInterYZB, diffSolidYZB, interSolidYZB1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理悬挑檐沟碰撞体
        Dim interSolidYZYTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZYTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZYTB1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(oldSolid, girderInterElem.colInterYZYTB, diffSolidYZYTB, interSolidYZYTB1, colATPC2,
                                 isError)
        If isError = True Then
            Return Nothing
        End If
        '处理框梁砌体碰撞体
        Dim interSolidYZKTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZKTB As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZKTB1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(oldSolid, girderInterElem.colInterYZKTB, diffSolidYZKTB, interSolidYZKTB1, colATPC2,
                                 isError)
        If isError = True Then
            Return Nothing
        End If
        '处理设备螺栓碰撞体
        Dim interSolidYZLT As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidYZLT As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidYZLT1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' From colInterYZLT onward most categories use the generic GetInterAndDiffSolid. Only the
        ' colInterTWall and colInterStairs steps switch to other helpers.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterYZLT, diffSolidYZLT, interSolidYZLT1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理门连窗碰撞体
        Dim interSolidMTJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidMTJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidMTJ1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterMTJ, diffSolidMTJ, interSolidMTJ1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理带洞加强边框碰撞体
        Dim interSolidDLJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidDLJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidDLJC1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Same pattern as above for colInterDLJC; its ...1 list is later tagged with priority 3.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterDLJC, diffSolidDLJC, interSolidDLJC1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理构件加劲板碰撞体
        Dim interSolidJSJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidJSJ As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidJSJ1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterJSJ, diffSolidJSJ, interSolidJSJ1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理圈梁接触处碰撞体
        Dim interSolidJCL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSolidJCL As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSolidJCL1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterJCL, diffSolidJCL, interSolidJCL1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理砼墙柱碰撞体——女儿墙，门窗套，装饰线
        Dim interTXJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffTXJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interTXJC1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterTXJC, diffTXJC, interTXJC1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理石笆净碰撞体
        Dim interSBJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffSBJC As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interSBJC1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterSBJC, diffSBJC, interSBJC1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理砌块类（孔洞等）碰撞体
        Dim interZM As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffZM As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interZM1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterZM, diffZM, interZM1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理砖柱碰撞体
        Dim interPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffPole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interPole1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterPole, diffPole, interPole1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理构件洞碰撞体
        Dim interHJD As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffHJD As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interHJD1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterHJD, diffHJD, interHJD1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理砼墙碰撞体
        Dim interTWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffTWall As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interTWall1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Only this call receives the four isDed flags. They therefore affect only interTWall1
        ' and, for a planar face, the priority-11 total interTWallModule.
        GetInterAndDiffSolid1(oldSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, diffTWall, interTWall1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理梁碰撞体1
        Dim interGirder1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffGirder1 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interGirder11 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The two girder collections are kept in separate lists, but both are later tagged
        ' priority 12 and both feed interGirderModule.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterGirder1, diffGirder1, interGirder11, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理梁碰撞体2
        Dim interGirder2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffGirder2 As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interGirder21 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterGirder2, diffGirder2, interGirder21, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理板碰撞体
        Dim interBoard As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffBoard As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interBoard1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' The colInterBoard result is later tagged priority 13 in the planar overlay.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterBoard, diffBoard, interBoard1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理填充墙体构件碰撞体
        Dim interTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffTYTG As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interTYTG1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterTYTG, diffTYTG, interTYTG1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理预留洞碰撞体
        Dim interYX As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffYX As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interYX1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterYX, diffYX, interYX1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理砼墙面碰撞体_预埋
        Dim interYP As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffYP As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interYP1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Same pattern for colInterYP; its ...1 list is later tagged with priority 16.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterYP, diffYP, interYP1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理楼地面碰撞体
        Dim interLJY As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffLJY As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interLJY1 As List(Of SolidInfo) = New List(Of SolidInfo)
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterLJY, diffLJY, interLJY1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理扶梯
        Dim interStairs As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffStairs As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interStairs1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Stairs use GetInterAndDiffSolidStair in this pass, whereas the non-planar branch
        ' re-derives them with the generic GetInterSolid.
        GetInterAndDiffSolidStair(oldSolid, girderInterElem.colInterStairs, diffStairs, interStairs1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If
        '处理楼梯边框
        Dim interStairsLanding As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim diffStairsLanding As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim interStairsLanding1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Last category of the first pass; reaching the next line means no helper set isError.
        GetInterAndDiffSolid(oldSolid, girderInterElem.colInterStairsLanding, diffStairsLanding, interStairsLanding1, colATPC2, isError)
        If isError = True Then
            Return Nothing
        End If

        ' These locals are filled by GetRelativeCoordinate for a planar face: two axis lines, an
        ' origin, two direction vectors and the xyzRef label.
        Dim tmpLine1 As Line = Nothing
        Dim tmpLine2 As Line = Nothing
        Dim origin As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' dx and dy are never changed, so the frame below always gets zero xRef and yRef offsets.
        Dim dx As Double = 0.0
        Dim dy As Double = 0.0
        Dim xyzRef As String = "XYZ"
        ' One frame shared by the face transform and every GetAreaGraphyParam call, so the face
        ' outlines and the overlaid solids are expressed in the same 2D coordinates.
        Dim axisInfo As MTJClass.AxisInformation = New MTJClass.AxisInformation()
        ' Nothing changes this before the Else branch tests it, so the recomputation block there
        ' always runs once per call.
        Dim isObjectFace As Boolean = True
        Dim isHorizontal As Boolean = False
        Dim normal As XYZ
        ' The normal is sampled at face parameter (0.5, 0.5). For a planar face the normal is the
        ' same everywhere, so the sample point does not change the result there.
        normal = curface.ComputeNormal(New UV(0.5, 0.5))
        ' Example: a normal of (0, 0, -1) gives |−1 + 1| = 0, below PRECISION, so the face is
        ' horizontal. A sloped normal (0, 0.6, 0.8) gives 0.2 and 1.8; neither is below a small
        ' tolerance, so it stays non-horizontal. Only the planar branch uses this flag.
        If (Math.Abs(normal.Z - 1.0) < PRECISION) OrElse (Math.Abs(normal.Z + 1.0) < PRECISION) Then
            isHorizontal = True
        End If
        ' Planar faces take the 2D overlay route below. Every other face type uses the solid-based
        ' GetNeedSubArea route in the Else branch.
        If TypeOf curface Is PlanarFace Then
            ' If no local frame can be built, the face contributes nothing. The method then
            ' returns the unfilled object without calling AddErrorInfo.
            If CalcGeometry3D.GetRelativeCoordinate(curface, tmpLine1, tmpLine2, origin, vectorX, vectorY, xyzRef) =
               False Then
                Return girderModuleInfo
            End If

            ' Copies the frame from GetRelativeCoordinate into axisInfo, which is then passed to
            ' the transform and to each overlay call.
            axisInfo.axisX = tmpLine1
            axisInfo.axisY = tmpLine2
            axisInfo.originPt = origin
            axisInfo.vectorX = vectorX
            axisInfo.vectorY = vectorY
            axisInfo.yRef = dy
            axisInfo.xRef = dx
            axisInfo.xyzRef = xyzRef

            Dim areaGraphyes As GraphicsWithHole() = Nothing
            ' A horizontal face is converted without the frame, while vertical or sloped faces are
            ' projected through axisInfo. Either way the result is an array of outlines that may
            ' contain holes.
            If (isHorizontal = True) Then
                CalcTransform.TransformFaceToAreaGraphy(curface, areaGraphyes)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curface, axisInfo, areaGraphyes)
            End If

            ' No outlines means no area to split, so the unfilled result is returned, again
            ' skipping AddErrorInfo.
            If areaGraphyes Is Nothing Then
                Return girderModuleInfo
            End If

            ' Each outline is processed on its own: overlaps are collected, resolved against the
            ' outline and summed. A face that maps to several outlines therefore accumulates into
            ' the same totals.
            For Each areaGraphy As GraphicsWithHole In areaGraphyes
                ' Reset to Nothing for every outline. The GetAreaGraphyParam calls below build it
                ' up, tagging each overlap with the priority passed as the sixth argument.
                Dim lstOverObj As List(Of BasicOverObjClass1) = Nothing
                ' Priority 1 is shared by the first seven categories; these are told apart later
                ' by element class name, not by priority.
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZZ1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZL1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZQ1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZB1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZYTB1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZKTB1, axisInfo, 1, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidYZLT1, axisInfo, 1, lstOverObj)
                ' Priorities 2 to 19 each map to exactly one total in the Select Case below, with
                ' both girder lists sharing 12. A new category needs both a priority here and a
                ' matching Case there.
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidMTJ1, axisInfo, 2, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidDLJC1, axisInfo, 3, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidJSJ1, axisInfo, 4, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSolidJCL1, axisInfo, 5, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interTXJC1, axisInfo, 6, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interSBJC1, axisInfo, 7, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interZM1, axisInfo, 8, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interPole1, axisInfo, 9, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interHJD1, axisInfo, 10, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interTWall1, axisInfo, 11, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interGirder11, axisInfo, 12, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interGirder21, axisInfo, 12, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interBoard1, axisInfo, 13, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interTYTG1, axisInfo, 14, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interYX1, axisInfo, 15, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interYP1, axisInfo, 16, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interLJY1, axisInfo, 17, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interStairs1, axisInfo, 18, lstOverObj)
                GetAreaGraphyParam(areaGraphy, curface, isHorizontal, interStairsLanding1, axisInfo, 19, lstOverObj)
                ' An outline with no overlaps has nothing to split out, so it is skipped.
                If lstOverObj Is Nothing OrElse lstOverObj.Count = 0 Then
                    Continue For
                End If

                ' The outline itself enters as the priority-0 base against which GetModuleOverObj
                ' resolves the tagged overlap objects.
                Dim baseObj As BasicOverObjClass1 = New BasicOverObjClass1()
                baseObj.priority = 0
                baseObj.obj = areaGraphy
                Dim lstModuleOverObj As List(Of BasicOverObjClass) = Nothing
                ' The resulting pieces each carry the priority and id used by the summing loop
                ' below.
                GetModuleOverObj(baseObj, lstOverObj, lstModuleOverObj)
                ' If resolution leaves no pieces, this outline adds nothing and no ids are
                ' recorded.
                If lstModuleOverObj Is Nothing OrElse lstModuleOverObj.Count = 0 Then
                    Continue For
                End If

                For Each overObj As BasicOverObjClass In lstModuleOverObj
                    ' CalcArea is scaled down by 1,000 twice. For example, a piece reporting
                    ' 2,500,000 adds 2.5 to its total.
                    Dim area As Double = overObj.obj.CalcArea() / 1000.0 / 1000.0
                    ' A priority with no Case, including 0, adds to no total, but its id is still
                    ' recorded in col3DCheckId below.
                    Select Case overObj.priority
                        Case 1
                            ' The element is looked up in PubModule.m_doc by overObj.id, so
                            ' priority-1 pieces must carry a real element id. Its component class
                            ' name picks which of the eight priority-1 totals receives the area.
                            ' The first matching branch wins, and a name matching none adds
                            ' nothing.
                            Dim className As String = MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(overObj.id)), PubModule.m_doc, "")
                            If className = "" Then
                                girderModuleInfo.interYZLModule += area
                            ElseIf className = "" OrElse className = "" Then
                                girderModuleInfo.interYZQModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZNEQModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZBModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZYTBModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZKTBModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZZModule += area
                            ElseIf className = "" Then
                                girderModuleInfo.interYZLTModule += area
                            End If
                        Case 2
                            girderModuleInfo.interMTJModule += area
                        Case 3
                            girderModuleInfo.interDLJCModule += area
                        Case 4
                            girderModuleInfo.interJSJModule += area
                        Case 5
                            girderModuleInfo.interJCLModule += area
                        Case 6
                            girderModuleInfo.interTXJCModule += area
                        Case 7
                            girderModuleInfo.interSBJCModule += area
                        Case 8
                            girderModuleInfo.interZMModule += area
                        Case 9
                            girderModuleInfo.interPoleModule += area
                        Case 10
                            girderModuleInfo.interHJDModule += area
                        Case 11
                            girderModuleInfo.interTWallModule += area
                        ' Pieces from both girder collections land here because both were tagged
                        ' 12.
                        Case 12
                            girderModuleInfo.interGirderModule += area
                        Case 13
                            girderModuleInfo.interBoardModule += area
                        Case 14
                            girderModuleInfo.interTYTGModule += area
                        Case 15
                            girderModuleInfo.interYXModule += area
                        Case 16
                            girderModuleInfo.interYPModule += area
                        Case 17
                            girderModuleInfo.interLJYModule += area
                        Case 18
                            girderModuleInfo.interStairsModule += area
                        Case 19
                            girderModuleInfo.interStairsLandingModule += area
                    End Select
                    ' A VB Collection throws on a duplicate key, so the id string is checked
                    ' first. An element overlapping several outlines, or several faces across
                    ' calls, is therefore listed once.
                    If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                        col3DCheckId.Add(overObj.id, overObj.id.ToString())
                    End If
                Next
            Next

        Else
            ' This block recomputes the intersection solids from girderInterElem with the
            ' GetInterSolid family, rather than reusing the ...1 lists from the first pass. It
            ' writes into the inter... lists declared at the top.
            If isObjectFace Then
                Dim colYZZ As Collection = girderInterElem.colInterYZZ
                ' The trailing False is passed to every GetInterSolid-family call in this block.
                interSolidYZZ = GetInterSolidYZZ(colYZZ, oldSolid, colATPC2, False)

                Dim colYZL As Collection = girderInterElem.colInterYZL
                interSolidYZL = GetInterSolidYZL(colYZL, oldSolid, colATPC2, False)

                Dim colYZQ As Collection = girderInterElem.colInterYZQ
                interSolidYZQ = GetInterSolidYZQ(colYZQ, oldSolid, colATPC2, False)

                Dim colYZB As Collection = girderInterElem.colInterYZB
                interSolidYZB = GetInterSolidYZB(colYZB, oldSolid, colATPC2, False)

                Dim colYZYTB As Collection = girderInterElem.colInterYZYTB
                interSolidYZYTB = GetInterSolidYZYTB(colYZYTB, oldSolid, colATPC2,
                                                     False)

                Dim colYZKTB As Collection = girderInterElem.colInterYZKTB
                interSolidYZKTB = GetInterSolidYZKTB(colYZKTB, oldSolid, colATPC2,
                                                     False)

                Dim colYZLT As Collection = girderInterElem.colInterYZLT
                interSolidYZLT = GetInterSolid(colYZLT, oldSolid, colATPC2, False)

                Dim colMTJ As Collection = girderInterElem.colInterMTJ
                interSolidMTJ = GetInterSolid(colMTJ, oldSolid, colATPC2, False)

                Dim colDLJC As Collection = girderInterElem.colInterDLJC
                interSolidDLJC = GetInterSolid(colDLJC, oldSolid, colATPC2, False)

                Dim colJSJ As Collection = girderInterElem.colInterJSJ
                interSolidJSJ = GetInterSolid(colJSJ, oldSolid, colATPC2, False)

                Dim colJCL As Collection = girderInterElem.colInterJCL
                interSolidJCL = GetInterSolid(colJCL, oldSolid, colATPC2, False)

                Dim colTXJC As Collection = girderInterElem.colInterTXJC
                interTXJC = GetInterSolid(colTXJC, oldSolid, colATPC2, False)

                Dim colSBJC As Collection = girderInterElem.colInterSBJC
                interSBJC = GetInterSolid(colSBJC, oldSolid, colATPC2, False)

                Dim colZM As Collection = girderInterElem.colInterZM
                interZM = GetInterSolid(colZM, oldSolid, colATPC2, False)

                Dim colPole As Collection = girderInterElem.colInterPole
                interPole = GetInterSolid(colPole, oldSolid, colATPC2, False)

                Dim colHJD As Collection = girderInterElem.colInterHJD
                ' colInterHJD gets its own GetInterSolidHJD here, although the first pass used the
                ' generic helper for it.
                interHJD = GetInterSolidHJD(colHJD, oldSolid, colATPC2, False)

                Dim colTWall As Collection = girderInterElem.colInterTWall
                ' Unlike the first pass, the wall solids here are found without the four isDed
                ' flags.
                interTWall = GetInterSolid(colTWall, oldSolid, colATPC2, False)

                Dim colGirder1 As Collection = girderInterElem.colInterGirder1
                interGirder1 = GetInterSolid(colGirder1, oldSolid, colATPC2,
                                             False)

                Dim colGirder2 As Collection = girderInterElem.colInterGirder2
                interGirder2 = GetInterSolid(colGirder2, oldSolid, colATPC2,
                                             False)

                Dim colBoard As Collection = girderInterElem.colInterBoard
                interBoard = GetInterSolid(colBoard, oldSolid, colATPC2,
                                           False)

                Dim colTYTG As Collection = girderInterElem.colInterTYTG
                interTYTG = GetInterSolid(colTYTG, oldSolid, colATPC2,
                                          False)

                Dim colYX As Collection = girderInterElem.colInterYX
                interYX = GetInterSolid(colYX, oldSolid, colATPC2,
                                        False)

                Dim colYP As Collection = girderInterElem.colInterYP
                interYP = GetInterSolid(colYP, oldSolid, colATPC2, False)

                Dim colLJY As Collection = girderInterElem.colInterLJY
                interLJY = GetInterSolid(colLJY, oldSolid, colATPC2, False)

                Dim colStairs As Collection = girderInterElem.colInterStairs
                interStairs = GetInterSolid(colStairs, oldSolid, colATPC2, False)

                Dim colStairsLanding As Collection = girderInterElem.colInterStairsLanding
                interStairsLanding = GetInterSolid(colStairsLanding, oldSolid, colATPC2, False)

                ' Cleared after the recomputation. Because it is a local, this has no effect
                ' beyond the current call.
                isObjectFace = False
            End If

            ' GetNeedSubArea measures how much of curface each solid list covers, with True passed
            ' for every category. The results add to the same fields the planar branch fills, so a
            ' GirderModuleInfo has the same layout whichever route the face took.
            girderModuleInfo.interYZZModule += GetNeedSubArea(curface, interSolidYZZ, True)
            girderModuleInfo.interYZLModule += GetNeedSubArea(curface, interSolidYZL, True)
            girderModuleInfo.interYZQModule += GetNeedSubArea(curface, interSolidYZQ, True)
            girderModuleInfo.interYZBModule += GetNeedSubArea(curface, interSolidYZB, True)
            '计算悬挑檐沟交集面积并减去
            girderModuleInfo.interYZYTBModule += GetNeedSubArea(curface, interSolidYZYTB, True)
            '计算框梁砌体交集面积并减去
            girderModuleInfo.interYZKTBModule += GetNeedSubArea(curface, interSolidYZKTB, True)
            '计算设备螺栓交集面积并减去
            girderModuleInfo.interYZLTModule += GetNeedSubArea(curface, interSolidYZLT, True)
            '计算门连窗交集面积并减去
            girderModuleInfo.interMTJModule += GetNeedSubArea(curface, interSolidMTJ, True)
            '计算带洞加强边框交集面积并减去
            girderModuleInfo.interDLJCModule += GetNeedSubArea(curface, interSolidDLJC, True)
            '计算构件加劲板交集面积并减去
            girderModuleInfo.interJSJModule += GetNeedSubArea(curface, interSolidJSJ, True)
            '计算圈梁接触处交集面积并减去
            girderModuleInfo.interJCLModule += GetNeedSubArea(curface, interSolidJCL, True)
            '计算砼墙、柱交集面积并减去
            girderModuleInfo.interTXJCModule += GetNeedSubArea(curface, interTXJC, True)
            '计算石笆净交集面积并减去
            girderModuleInfo.interSBJCModule += GetNeedSubArea(curface, interSBJC, True)
            '计算砌块类交集面积并减去
            girderModuleInfo.interZMModule += GetNeedSubArea(curface, interZM, True)
            '计算砖柱交集面积并减去
            girderModuleInfo.interPoleModule += GetNeedSubArea(curface, interPole, True)
            '计算构件洞交集面积并减去
            girderModuleInfo.interHJDModule += GetNeedSubArea(curface, interHJD, True)
            '计算砼墙交集面积并减去
            girderModuleInfo.interTWallModule += GetNeedSubArea(curface, interTWall, True)
            '计算梁1交集面积并减去
            girderModuleInfo.interGirderModule += GetNeedSubArea(curface, interGirder1, True)
            '计算梁2交集面积并减去
            girderModuleInfo.interGirderModule += GetNeedSubArea(curface, interGirder2, True)
            '计算板交集面积并减去
            girderModuleInfo.interBoardModule += GetNeedSubArea(curface, interBoard, True)
            '计算填充墙、体构件交集面积并减去
            girderModuleInfo.interTYTGModule += GetNeedSubArea(curface, interTYTG, True)
            '计算预留洞交集面积并减去
            girderModuleInfo.interYXModule += GetNeedSubArea(curface, interYX, True)
            '计算砼墙面_预埋交集面积并减去
            girderModuleInfo.interYPModule += GetNeedSubArea(curface, interYP, True)
            '计算楼地面交集面积并减去
            girderModuleInfo.interLJYModule += GetNeedSubArea(curface, interLJY, True)
            '计算扶梯交集面积并减去
            girderModuleInfo.interStairsModule += GetNeedSubArea(curface, interStairs, True)
            '计算扶梯边框交集面积并减去
            girderModuleInfo.interStairsLandingModule += GetNeedSubArea(curface, interStairsLanding, True)
        End If

        '记录误差信息
        AddErrorInfo(curEle, colATPC2, calcItem)
        ' Every field was built with += from a new GirderModuleInfo, so the returned object holds
        ' only the areas found on this face. This return is the only exit that follows
        ' AddErrorInfo.
        Return girderModuleInfo
    End Function

End Class
