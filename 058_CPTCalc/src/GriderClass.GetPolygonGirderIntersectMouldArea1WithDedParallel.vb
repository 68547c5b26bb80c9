' Works out, for one beam, the formwork area covered by each kind of neighbouring element, in
' square metres per kind, and can also total the unfolded ground-beam area left uncovered. The
' beam's extruded solid is intersected with each neighbour collection in girderInterElem; the
' helpers share colDt and isError. Planar faces are projected to 2D graphics, and each kind's
' pieces are tagged and resolved together by GetModuleOverObj before being summed by kind.
' Non-planar faces use GetNeedSubArea against whole intersection solids built lazily, once. With
' isAddDt, ground-beam faces from leftPf and rightPf go through both paths against DtArea, and
' AddErrorInfo reports colDt last.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CPTLib


Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "核心计算-模架"
    ''' <summary>
    ''' Works out, for one beam, how much of its formwork faces is covered by each kind of
    ''' neighbouring part. The result is returned in square metres, one field per kind. It returns
    ''' an all-zero GirderModuleInfo when mouldFace is Nothing or empty, but returns Nothing as soon
    ''' as any intersection helper sets isError, so callers must tell the two apart. DtArea and
    ''' col3DCheckId are only added to or subtracted from here, never cleared.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea1(ByVal curEle As Element, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean, ByVal isAddDt As Boolean, ByVal mouldFace As Collection, ByVal girderInterElem As GirderModuleInterElem, ByVal isAddBottom As Boolean, ByVal bottomFace As Face, ByRef DtArea As Double, ByRef col3DCheckId As Collection, ByVal calcItem As String, ByRef isError As Boolean) As GirderModuleInfo
        ' Every total in this object is only raised with +=, across all faces and all graphics of
        ' each face, and nothing is reset between faces. The returned value is therefore the sum
        ' over the whole face set, and a face that is visited twice would be counted twice.
        Dim girderModuleInfo1 As New GirderModuleInfo
        ' An empty face list returns before any solid is built, so nothing is reported and DtArea
        ' and col3DCheckId stay as passed in.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            Return girderModuleInfo1
        End If
        ' The beam's extruded body; every intersection below is taken against it.
        Dim girderSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)               '拉伸体
        Dim colDtGeo As New Collection      '地梯
        ' colDt is one Collection object handed to every helper below and to the lazy whole-solid
        ' builds in both loops. Every addition therefore lands in this single instance, which
        ' AddErrorInfo reads once at the very end of a call that returned no early Nothing.
        Dim colDt As New Collection       '地梯
        '先处理Y向构件
        Dim YZZInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZZSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZZErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' Every helper below shares colDt and isError, and the first one to set isError ends the
        ' whole call with Nothing. AddErrorInfo runs only at the end, so whatever colDt has
        ' gathered by then is never reported. col3DCheckId is also left unchanged, because it is
        ' only written inside the face loop.
        GetInterAndDiffSolidYZZ(girderSolid, girderInterElem.colInterYZZ, YZZSolidList, YZZErrorSolidList, colDt, isError)
        ' isError is ByRef, so the caller sees the flag exactly as the failing helper left it, and
        ' any totals gathered so far are dropped with the local result object.
        If isError Then
            Return Nothing
        End If

        ' Each helper runs only after all the earlier ones have succeeded. A failure reported by
        ' an earlier kind therefore stops the call before any later kind is intersected, and later
        ' kinds add nothing to colDt in that run.
        Dim YZLInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZLSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZLErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' The YZL pieces found here are tagged GRIDER_YZL along with the other Y-direction kinds.
        ' Once the overlaps are resolved, the element's class name, not this list, decides which
        ' total they join.
        GetInterAndDiffSolidYZL(girderSolid, girderInterElem.colInterYZL, YZLSolidList, YZLErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YZQInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZQSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZQErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' YZQ pieces are also filed later by class name. A YZQ-class element and a YZLZ-class
        ' element end up in the same interYZQModule total on the planar path.
        GetInterAndDiffSolidYZQ(girderSolid, girderInterElem.colInterYZQ, YZQSolidList, YZQErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YZBInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZBSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZBErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' The YZB, YZYTB and YZKTB blocks follow the same pattern, each with its own helper and
        ' its own neighbour collection from girderInterElem.
        GetInterAndDiffSolidYZB(girderSolid, girderInterElem.colInterYZB, YZBSolidList, YZBErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YZYTBInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZYTBSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZYTBErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolidYZYTB(girderSolid, girderInterElem.colInterYZYTB, YZYTBSolidList, YZYTBErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YZKTBInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZKTBSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZKTBErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' This is the last Y-direction kind with a dedicated helper. The YZLT block that follows
        ' goes through the generic helper instead.
        GetInterAndDiffSolidYZKTB(girderSolid, girderInterElem.colInterYZKTB, YZKTBSolidList, YZKTBErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YZLTInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YZLTSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YZLTErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' YZLT goes through the generic GetInterAndDiffSolid, unlike the other Y-direction kinds,
        ' which each have their own helper. It is still tagged GRIDER_YZL below and separated by
        ' class name.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYZLT, YZLTSolidList, YZLTErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        ' On the non-planar path the lazy build writes MTJ results into MeijtDtAreaList rather
        ' than MeijtInterSolidList. This keeps the list filled here, which the planar path reads,
        ' from being replaced by the whole-solid list.
        Dim MeijtDtAreaList As New List(Of SolidInfo)
        Dim MeijtInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim MeijtErrorSolidList As New List(Of SolidInfo)          '次体
        ' For this kind the pieces land in MeijtInterSolidList, which the face loop reads. The
        ' non-planar path uses MeijtDtAreaList instead.
        GetInterSolid(girderSolid, girderInterElem.colInterMTJ, MeijtInterSolidList, MeijtErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim DLJCInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim DLJCSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim DLJCErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' From here on, most kinds use GetInterSolid, which stores its pieces in the kind's
        ' SolidList and ErrorSolidList pair; only MTJ above stored them in its InterSolidList. The
        ' pair filled here is what GetAreaGraphyParam later receives for this kind.
        GetInterSolid(girderSolid, girderInterElem.colInterDLJC, DLJCSolidList,
                      DLJCErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If


        Dim JSJInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim JSJSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim JSJErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' JSJ, JCL, TXJC and SBJC repeat the DLJC pattern exactly. Each writes its own pair of
        ' lists and maps to its own LAYER_ priority in the face loops.
        GetInterSolid(girderSolid, girderInterElem.colInterJSJ, JSJSolidList, JSJErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim JCLInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim JCLSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim JCLErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterSolid(girderSolid, girderInterElem.colInterJCL, JCLSolidList, JCLErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim TXJCInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim TXJCSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim TXJCErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterSolid(girderSolid, girderInterElem.colInterTXJC, TXJCSolidList, TXJCErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim SBJCInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim SBJCSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim SBJCErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterSolid(girderSolid, girderInterElem.colInterSBJC, SBJCSolidList, SBJCErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim ZMInterSolidList As New List(Of SolidInfo)   '合并后的
        Dim ZMSolidList As New List(Of SolidInfo)         '合并前次体
        Dim ZMErrorSolidList As New List(Of SolidInfo) '合并前主体
        ' ZM and Pole use the same GetInterSolid call. Their ErrorSolidList is passed first to
        ' GetAreaGraphyParam, in the same argument position as every other kind.
        GetInterSolid(girderSolid, girderInterElem.colInterZM, ZMSolidList, ZMErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim PoleInterSolidList As New List(Of SolidInfo)   '合并后的
        Dim PoleSolidList As New List(Of SolidInfo)         '合并前次体
        Dim PoleErrorSolidList As New List(Of SolidInfo) '合并前主体
        GetInterSolid(girderSolid, girderInterElem.colInterPole, PoleSolidList, PoleErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim HJDInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim HJDSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim HJDErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' HJD has its own intersection helper here, and its own whole-solid builder,
        ' GetInterSolidHJD, on the non-planar path.
        GetInterSolidHJD(girderSolid, girderInterElem.colInterHJD, HJDSolidList, HJDErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim TWallInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim TWallSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim TWallErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' Only the TWall intersection takes the parallel and non-parallel deduction switches;
        ' every other kind is handled without them.
        GetInterAndDiffSolid1(girderSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, TWallSolidList, TWallErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim Gird1InterSolidList As New List(Of SolidInfo)     '合并后的
        Dim Gird1SolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim Gird1ErrorSolidList As New List(Of SolidInfo)          '次体
        ' Gird1 is intersected with GetInterSolid, while Gird2 below goes through
        ' GetInterAndDiffSolid. Both later feed the single GRIDER priority and the single
        ' interGirderModule total.
        GetInterSolid(girderSolid, girderInterElem.colInterGirder1, Gird1SolidList, Gird1ErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim Gird2InterSolidList As New List(Of SolidInfo)     '合并后的
        Dim Gird2SolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim Gird2ErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' Gird1 and Gird2 both end up in interGirderModule. Gird2 is later passed to
        ' GetAreaGraphyParam without its original-solid list.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterGirder2, Gird2SolidList, Gird2ErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim BoardInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim BoardSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim BoardErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' Board, TYTG, YX, YP, LJY and the stair landing all use the generic GetInterAndDiffSolid
        ' with the same argument pattern. Only the neighbour collection and the lists differ
        ' between them.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterBoard, BoardSolidList, BoardErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim TYTGInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim TYTGSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim TYTGErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterTYTG, TYTGSolidList, TYTGErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YXInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YXSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YXErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYX, YXSolidList, YXErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim YPInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim YPSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim YPErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYP, YPSolidList, YPErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        Dim LJYInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim LJYSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim LJYErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterLJY, LJYSolidList, LJYErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        '添加楼梯
        Dim StairsInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim StairsSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim StairsErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        ' Stairs have their own helper, GetInterAndDiffSolidStair. On the non-planar path, though,
        ' they are built with the generic GetInterSolid like most other kinds.
        GetInterAndDiffSolidStair(girderSolid, girderInterElem.colInterStairs, StairsSolidList, StairsErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        '添加楼梯休息板
        Dim StairsLandingInterSolidList As New List(Of SolidInfo)     '合并后的
        Dim StairsLandingSolidList As New List(Of SolidInfo)          '合并前的（原体）
        Dim StairsLandingErrorSolidList As New List(Of SolidInfo)          '合并前的（次体）
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterStairsLanding, StairsLandingSolidList, StairsLandingErrorSolidList, colDt, isError)
        If isError Then
            Return Nothing
        End If

        ' These axis outputs are declared once, without values, and refilled by
        ' GetRelativeCoordinate for each face. They are read only after that call returns True, so
        ' a failed face never projects with a previous face's axes.
        Dim relativeCoordinateRightAxisX As Autodesk.Revit.DB.Line
        Dim relativeCoordinateRightAxisY As Autodesk.Revit.DB.Line
        Dim relativeCoordinateRightOriginPt As XYZ
        Dim relativeCoordinateRightVectorX As XYZ
        Dim relativeCoordinateRightVectorY As XYZ
        ' These two references stay 0 for every face; only the axes, origin and vectors change
        ' from face to face.
        Dim relativeCoordinateYLine As Double = 0
        Dim relativeCoordinateXLine As Double = 0
        ' xyzRef starts as the right-view bottom direction constant and is passed into
        ' GetRelativeCoordinate before being copied into axisInfo. Whatever value it holds after
        ' that call is what the projection and GetAreaGraphyParam receive.
        Dim xyzRef As String = ConstNums.GRAPH_RIGHT_VIEW_BTM_DIR
        ' A single AxisInformation instance serves both face loops; each planar face overwrites
        ' all of its fields before use.
        Dim axisInfo As New MTJClass.AxisInformation
        ' Guards the lazy build of the whole-solid intersection lists used for non-planar faces.
        ' It is set once and never reset, so those lists are built at most once per call and
        ' shared by the mould faces and the ground-beam faces.
        Dim isCalcGirderInter As Boolean = True
        ' Each mould face takes one of three routes. It is skipped if it is the excluded bottom
        ' face, sent through 2D overlap resolution if it is a PlanarFace, or deducted with
        ' GetNeedSubArea against whole intersection solids otherwise.
        For Each oneFace As Face In mouldFace
            '判断是否为模板底面
            Dim isBottomFace As Boolean = False
            ' A normal whose Z is within PRECISION of +1 or -1 marks a horizontal face, top as
            ' well as bottom. Such a face is projected straight to plan instead of through the
            ' face's own axes. The normal is sampled at the middle of the UV range, which for a
            ' planar face gives the same result as any other point.
            If Math.Abs(oneFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Math.Abs(oneFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isBottomFace = True
            End If

            ' A face equal to bottomFace is left out entirely, with no deduction and no ids
            ' recorded, unless isAddBottom is set.
            If isAddBottom OrElse Not oneFace.Equals(bottomFace) Then
                ' Even a horizontal planar face must pass GetRelativeCoordinate before it is
                ' projected. The plan projection itself does not use axisInfo, but
                ' GetAreaGraphyParam is still handed the freshly filled axisInfo together with
                ' isBottomFace.
                If TypeOf oneFace Is PlanarFace Then
                    ' When no local axis system can be built, this planar face is passed over and
                    ' nothing is deducted from it.
                    If CalcGeometry3D.GetRelativeCoordinate(oneFace, relativeCoordinateRightAxisX, relativeCoordinateRightAxisY,
                                            relativeCoordinateRightOriginPt, relativeCoordinateRightVectorX, relativeCoordinateRightVectorY, xyzRef) = True Then
                        ' axisInfo is one object reused for every face, so each of its fields is
                        ' overwritten here before the face is projected.
                        axisInfo.axisX = relativeCoordinateRightAxisX
                        axisInfo.axisY = relativeCoordinateRightAxisY
                        axisInfo.originPt = relativeCoordinateRightOriginPt
                        axisInfo.vectorX = relativeCoordinateRightVectorX
                        axisInfo.vectorY = relativeCoordinateRightVectorY
                        axisInfo.yRef = relativeCoordinateYLine
                        axisInfo.xRef = relativeCoordinateXLine
                        axisInfo.xyzRef = xyzRef
                        ' A single face can yield several graphics, each possibly with holes. Each
                        ' one is matched against the neighbours on its own.
                        Dim girderGraphy As GraphicsWithHole() = Nothing
                        If isBottomFace Then
                            CalcTransform.TransformFaceToAreaGraphy(oneFace, girderGraphy)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(oneFace, axisInfo, girderGraphy)
                        End If
                        ' When the projection yields no graphics, this face adds nothing to any
                        ' total and records no ids.
                        If Not girderGraphy Is Nothing Then
                            For Each oneGraphy As GraphicsWithHole In girderGraphy
                                ' The list is created fresh for every graphic. Pieces found on one
                                ' graphic therefore never compete with pieces from another graphic
                                ' or another face in GetModuleOverObj. It starts as Nothing, which
                                ' is why the later test checks for both Nothing and empty.
                                Dim girderModuleList As List(Of BasicOverObjClass1) = Nothing
                                ' Every kind appends to the same girderModuleList, tagged with its
                                ' RfaFamilyNameOrder value. The seven Y-direction kinds all share
                                ' GRIDER_YZL and are told apart only after the overlaps are
                                ' resolved.
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZZErrorSolidList, YZZSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZLErrorSolidList, YZLSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZQErrorSolidList, YZQSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZBErrorSolidList, YZBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZYTBErrorSolidList, YZYTBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZKTBErrorSolidList, YZKTBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YZLTErrorSolidList, YZLTSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                ' MTJ is the one kind whose second list here is its
                                ' InterSolidList, because that is where its GetInterSolid call
                                ' stored the pieces.
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, MeijtErrorSolidList, MeijtInterSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_MTJ, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, DLJCErrorSolidList, DLJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_DLJC, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, JSJErrorSolidList, JSJSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_JSJ, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, JCLErrorSolidList, JCLSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_JCL, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, TXJCErrorSolidList, TXJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_TXJC, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, SBJCErrorSolidList, SBJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_SBJC, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, ZMErrorSolidList, ZMSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.ZM, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, PoleErrorSolidList, PoleSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.POLE, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, HJDErrorSolidList, HJDSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.HJD, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, TWallErrorSolidList, TWallSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.TWALL, girderModuleList)
                                ' Gird1 passes both of its lists, while the Gird2 call on the next
                                ' line uses the overload that takes only the error list. Both tag
                                ' their pieces GRIDER.
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, Gird1ErrorSolidList, Gird1SolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, Gird2ErrorSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER, girderModuleList)             ''添加第二类梁的计算
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, BoardErrorSolidList, BoardSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.BOARD, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, TYTGErrorSolidList, TYTGSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.TYTG, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YXErrorSolidList, YXSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.YX, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, YPErrorSolidList, YPSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.YP, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, LJYErrorSolidList, LJYSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LJY, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, StairsErrorSolidList, StairsSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.STAIRS, girderModuleList)
                                GetAreaGraphyParam(oneGraphy, oneFace, isBottomFace, StairsLandingErrorSolidList, StairsLandingSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.STAIRSLANDINGPLATE, girderModuleList)
                                ' When no neighbour produced a piece on this graphic, nothing is
                                ' deducted from it.
                                If Not girderModuleList Is Nothing AndAlso girderModuleList.Count <> 0 Then
                                    ' The beam's own graphic goes in with priority 0 against all
                                    ' the collected pieces. GetModuleOverObj hands back the
                                    ' covered pieces, each still carrying its kind as priority and
                                    ' the id of the element it came from.
                                    Dim tempGirderModuleInfo As BasicOverObjClass1 = New BasicOverObjClass1
                                    tempGirderModuleInfo.priority = 0
                                    tempGirderModuleInfo.obj = oneGraphy
                                    Dim overObjList As List(Of BasicOverObjClass) = Nothing
                                    ' GetModuleOverObj returns through overObjList the pieces that
                                    ' cover the beam graphic. Each piece keeps the priority it was
                                    ' tagged with and its source element id, and those two values
                                    ' drive the filing and recording below.
                                    GetModuleOverObj(tempGirderModuleInfo, girderModuleList, overObjList)
                                    If Not overObjList Is Nothing AndAlso overObjList.Count <> 0 Then
                                        ' Every covered piece is handled on its own. Two pieces
                                        ' from the same element both add their area, but the
                                        ' element id is recorded only once.
                                        For Each tempOverObj In overObjList
                                            ' Dividing by 1000 twice turns the square millimetres
                                            ' of the projected graphic into the square metres kept
                                            ' in GirderModuleInfo, e.g. 1,500,000 mm² gives 1.5
                                            ' m². The ground-beam loop subtracts the same CalcArea
                                            ' value unscaled from a square-millimetre total.
                                            Dim area As Double = tempOverObj.obj.CalcArea() / 1000 / 1000
                                            ' The priority comes from the RfaFamilyNameOrder value
                                            ' passed to GetAreaGraphyParam. That value picks
                                            ' exactly one Case below, or none at all.
                                            Dim rfaNameReg As Integer = tempOverObj.priority
                                            ' A piece whose priority matches no case is added to
                                            ' no field, but its id is still recorded below.
                                            Select Case rfaNameReg
                                                Case ConstNums.RfaFamilyNameOrder.GRIDER_YZL
                                                    ' For Y-direction pieces the element's class name
                                                    ' picks the field. YZQ and YZLZ both go to
                                                    ' interYZQModule, and a name that matches none of
                                                    ' the branches leaves the area out of every total.
                                                    Dim compPropClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tempOverObj.id)), m_doc, ComponentProper.PropertyOfAttributeClass.STR_PC_LEVEL)
                                                    If compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZL Then
                                                        girderModuleInfo1.interYZLModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZQ OrElse compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZLZ Then
                                                        girderModuleInfo1.interYZQModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZNEQ Then
                                                        girderModuleInfo1.interYZNEQModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZB Then
                                                        girderModuleInfo1.interYZBModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZYTB Then
                                                        girderModuleInfo1.interYZYTBModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZKTB Then
                                                        girderModuleInfo1.interYZKTBModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZZ Then
                                                        girderModuleInfo1.interYZZModule += area
                                                    ElseIf compPropClassName = PublicClass.GriderModule.ObjTypeClassName.YZLT Then
                                                        girderModuleInfo1.interYZLTModule += area
                                                    End If
                                                ' Outside the Y-direction case, each priority maps
                                                ' to exactly one total. For instance, a 0.4 m² piece
                                                ' tagged LAYER_MTJ raises interMTJModule by 0.4 and
                                                ' leaves every other field unchanged.
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_MTJ
                                                    girderModuleInfo1.interMTJModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_DLJC
                                                    girderModuleInfo1.interDLJCModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_JSJ
                                                    girderModuleInfo1.interJSJModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_JCL
                                                    girderModuleInfo1.interJCLModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_TXJC
                                                    girderModuleInfo1.interTXJCModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LAYER_SBJC
                                                    girderModuleInfo1.interSBJCModule += area
                                                Case ConstNums.RfaFamilyNameOrder.ZM
                                                    girderModuleInfo1.interZMModule += area
                                                Case ConstNums.RfaFamilyNameOrder.POLE
                                                    girderModuleInfo1.interPoleModule += area
                                                Case ConstNums.RfaFamilyNameOrder.HJD
                                                    girderModuleInfo1.interHJDModule += area
                                                Case ConstNums.RfaFamilyNameOrder.TWALL
                                                    girderModuleInfo1.interTWallModule += area
                                                ' Pieces from Gird1 and from Gird2 both arrive with
                                                ' GRIDER priority, so they cannot be told apart here
                                                ' and are summed together.
                                                Case ConstNums.RfaFamilyNameOrder.GRIDER
                                                    girderModuleInfo1.interGirderModule += area
                                                Case ConstNums.RfaFamilyNameOrder.BOARD
                                                    girderModuleInfo1.interBoardModule += area
                                                Case ConstNums.RfaFamilyNameOrder.TYTG
                                                    girderModuleInfo1.interTYTGModule += area
                                                Case ConstNums.RfaFamilyNameOrder.YX
                                                    girderModuleInfo1.interYXModule += area
                                                Case ConstNums.RfaFamilyNameOrder.YP
                                                    girderModuleInfo1.interYPModule += area
                                                Case ConstNums.RfaFamilyNameOrder.LJY
                                                    girderModuleInfo1.interLJYModule += area
                                                Case ConstNums.RfaFamilyNameOrder.STAIRS
                                                    girderModuleInfo1.interStairsModule += area
                                                Case ConstNums.RfaFamilyNameOrder.STAIRSLANDINGPLATE
                                                    girderModuleInfo1.interStairsLandingModule += area
                                            End Select
                                            '保存扣减信息
                                            If Not col3DCheckId.Contains(tempOverObj.id.ToString) Then
                                                col3DCheckId.Add(tempOverObj.id, tempOverObj.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Faces that are not PlanarFace skip the 2D overlap step. Their deduction
                    ' comes from GetNeedSubArea against the whole intersection solids instead.
                    If isCalcGirderInter = True Then
                        '用于计算梁与梁及其它构件之间的相减关系，当不需要时便不计算
                        YZZInterSolidList = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, colDt, False)
                        YZLInterSolidList = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, colDt, False)
                        YZQInterSolidList = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, colDt, False)
                        YZBInterSolidList = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, colDt, False)
                        YZYTBInterSolidList = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, colDt, False)
                        YZKTBInterSolidList = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, colDt, False)
                        ' YZLT and MTJ, like most non-Y kinds, use the generic GetInterSolid
                        ' overload here, even though the planar path used GetInterAndDiffSolid for
                        ' YZLT.
                        YZLTInterSolidList = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, colDt, False)
                        MeijtDtAreaList = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, colDt, False)
                        DLJCInterSolidList = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, colDt, False)
                        JSJInterSolidList = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, colDt, False)
                        JCLInterSolidList = GetInterSolid(girderInterElem.colInterJCL, girderSolid, colDt, False)
                        TXJCInterSolidList = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, colDt, False)
                        SBJCInterSolidList = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, colDt, False)
                        ZMInterSolidList = GetInterSolid(girderInterElem.colInterZM, girderSolid, colDt, False)
                        PoleInterSolidList = GetInterSolid(girderInterElem.colInterPole, girderSolid, colDt, False)
                        HJDInterSolidList = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, colDt, False)
                        ' TWall is built here with plain GetInterSolid. The isDedParallel and
                        ' isDedUnparallel switches therefore have no effect on the deduction taken
                        ' from non-planar faces.
                        TWallInterSolidList = GetInterSolid(girderInterElem.colInterTWall, girderSolid, colDt, False)
                        Gird1InterSolidList = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, colDt, False)
                        Gird2InterSolidList = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, colDt, False)
                        BoardInterSolidList = GetInterSolid(girderInterElem.colInterBoard, girderSolid, colDt, False)
                        TYTGInterSolidList = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, colDt, False)
                        YXInterSolidList = GetInterSolid(girderInterElem.colInterYX, girderSolid, colDt, False)
                        YPInterSolidList = GetInterSolid(girderInterElem.colInterYP, girderSolid, colDt, False)
                        LJYInterSolidList = GetInterSolid(girderInterElem.colInterLJY, girderSolid, colDt, False)
                        StairsInterSolidList = GetInterSolid(girderInterElem.colInterStairs, girderSolid, colDt, False)
                        StairsLandingInterSolidList = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, colDt, False)
                        ' Clearing the flag here is what makes a later non-planar face, in this
                        ' loop or in the ground-beam loop, reuse these lists instead of rebuilding
                        ' them.
                        isCalcGirderInter = False
                    End If
                    '用于计算完3D剩余的2D面积
                    girderModuleInfo1.interYZZModule += GetNeedSubArea(oneFace, YZZInterSolidList, True)
                    girderModuleInfo1.interYZLModule += GetNeedSubArea(oneFace, YZLInterSolidList, True)
                    girderModuleInfo1.interYZQModule += GetNeedSubArea(oneFace, YZQInterSolidList, True)
                    girderModuleInfo1.interYZBModule += GetNeedSubArea(oneFace, YZBInterSolidList, True)
                    girderModuleInfo1.interYZYTBModule += GetNeedSubArea(oneFace, YZYTBInterSolidList, True)
                    girderModuleInfo1.interYZKTBModule += GetNeedSubArea(oneFace, YZKTBInterSolidList, True)
                    girderModuleInfo1.interYZLTModule += GetNeedSubArea(oneFace, YZLTInterSolidList, True)
                    girderModuleInfo1.interMTJModule += GetNeedSubArea(oneFace, MeijtDtAreaList, True)
                    girderModuleInfo1.interDLJCModule += GetNeedSubArea(oneFace, DLJCInterSolidList, True)
                    girderModuleInfo1.interJSJModule += GetNeedSubArea(oneFace, JSJInterSolidList, True)
                    girderModuleInfo1.interJCLModule += GetNeedSubArea(oneFace, JCLInterSolidList, True)
                    girderModuleInfo1.interTXJCModule += GetNeedSubArea(oneFace, TXJCInterSolidList, True)
                    girderModuleInfo1.interSBJCModule += GetNeedSubArea(oneFace, SBJCInterSolidList, True)
                    girderModuleInfo1.interZMModule += GetNeedSubArea(oneFace, ZMInterSolidList, True)
                    girderModuleInfo1.interPoleModule += GetNeedSubArea(oneFace, PoleInterSolidList, True)
                    girderModuleInfo1.interHJDModule += GetNeedSubArea(oneFace, HJDInterSolidList, True)
                    girderModuleInfo1.interTWallModule += GetNeedSubArea(oneFace, TWallInterSolidList, True)
                    ' Both girder lists add to the same interGirderModule field.
                    girderModuleInfo1.interGirderModule += GetNeedSubArea(oneFace, Gird1InterSolidList, True)
                    ' Both girder lists are subtracted face by face. If a region were present in
                    ' both lists, it would be counted once for each list.
                    girderModuleInfo1.interGirderModule += GetNeedSubArea(oneFace, Gird2InterSolidList, True)
                    girderModuleInfo1.interBoardModule += GetNeedSubArea(oneFace, BoardInterSolidList, True)
                    girderModuleInfo1.interTYTGModule += GetNeedSubArea(oneFace, TYTGInterSolidList, True)
                    girderModuleInfo1.interYXModule += GetNeedSubArea(oneFace, YXInterSolidList, True)
                    girderModuleInfo1.interYPModule += GetNeedSubArea(oneFace, YPInterSolidList, True)
                    girderModuleInfo1.interLJYModule += GetNeedSubArea(oneFace, LJYInterSolidList, True)
                    girderModuleInfo1.interStairsModule += GetNeedSubArea(oneFace, StairsInterSolidList, True)
                    girderModuleInfo1.interStairsLandingModule += GetNeedSubArea(oneFace, StairsLandingInterSolidList, True)
                End If
            End If
        Next

        '增加地梯展开面积
        If isAddDt = True Then
            ' leftPf and rightPf are class members. Only those that are not Nothing are passed on,
            ' so with both Nothing the collection handed over is empty.
            Dim leftOrRightPf As New Collection
            If Not leftPf Is Nothing Then
                leftOrRightPf.Add(leftPf)
            End If
            If Not rightPf Is Nothing Then
                leftOrRightPf.Add(rightPf)
            End If
            Dim girderDtFace As Collection = CalcGeometry3D.GetEqualAppointSizeFace(curEle, leftOrRightPf)
            ' When no matching faces are returned, DtArea is left exactly as passed in.
            If Not girderDtFace Is Nothing AndAlso girderDtFace.Count > 0 Then
                For Each dtFace As Face In girderDtFace
                    '增加地梯的展开面积
                    DtArea += dtFace.Area * 304.8 * 304.8
                    '判断是否为模板底面
                    Dim isBottomFace As Boolean = False
                    ' Same horizontal-face test as in the mould loop, with the same PRECISION
                    ' tolerance.
                    If Math.Abs(dtFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(dtFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isBottomFace = True
                    End If

                    ' Same bottomFace exclusion as for the mould faces. The unfolded area above
                    ' has already been added, though, so a skipped face keeps its full area in
                    ' DtArea.
                    If isAddBottom OrElse Not dtFace.Equals(bottomFace) Then
                        If TypeOf dtFace Is PlanarFace Then
                            ' A planar ground-beam face without local axes is skipped with
                            ' Continue For after its unfolded area has already been added, so
                            ' nothing is subtracted from it.
                            If CalcGeometry3D.GetRelativeCoordinate(dtFace, relativeCoordinateRightAxisX, relativeCoordinateRightAxisY,
                                                    relativeCoordinateRightOriginPt, relativeCoordinateRightVectorX, relativeCoordinateRightVectorY, xyzRef) = False Then Continue For
                            ' These assignments repeat those of the mould loop, so axisInfo now
                            ' describes this ground-beam face, and any axes left over from the
                            ' last mould face are overwritten.
                            axisInfo.axisX = relativeCoordinateRightAxisX
                            axisInfo.axisY = relativeCoordinateRightAxisY
                            axisInfo.originPt = relativeCoordinateRightOriginPt
                            axisInfo.vectorX = relativeCoordinateRightVectorX
                            axisInfo.vectorY = relativeCoordinateRightVectorY
                            axisInfo.yRef = relativeCoordinateYLine
                            axisInfo.xRef = relativeCoordinateXLine
                            axisInfo.xyzRef = xyzRef
                            Dim girderGraphy As GraphicsWithHole() = Nothing
                            If isBottomFace Then
                                CalcTransform.TransformFaceToAreaGraphy(dtFace, girderGraphy)
                            Else
                                CalcTransform.TransformFaceToAreaGraphy(dtFace, axisInfo, girderGraphy)
                            End If
                            If Not girderGraphy Is Nothing Then
                                For Each oneGraphy As GraphicsWithHole In girderGraphy
                                    ' Each graphic gets a fresh list, and every kind is tagged
                                    ' exactly as in the mould loop. A neighbour is therefore
                                    ' resolved the same way here, but the result feeds DtArea
                                    ' instead of the per-kind totals.
                                    Dim girderModuleList As List(Of BasicOverObjClass1) = Nothing
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZZErrorSolidList, YZZSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZLErrorSolidList, YZLSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZQErrorSolidList, YZQSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZBErrorSolidList, YZBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZYTBErrorSolidList, YZYTBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZKTBErrorSolidList, YZKTBSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YZLTErrorSolidList, YZLTSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER_YZL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, MeijtErrorSolidList, MeijtInterSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_MTJ, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, DLJCErrorSolidList, DLJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_DLJC, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, JSJErrorSolidList, JSJSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_JSJ, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, JCLErrorSolidList, JCLSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_JCL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, TXJCErrorSolidList, TXJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_TXJC, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, SBJCErrorSolidList, SBJCSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LAYER_SBJC, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, ZMErrorSolidList, ZMSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.ZM, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, PoleErrorSolidList, PoleSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.POLE, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, HJDErrorSolidList, HJDSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.HJD, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, TWallErrorSolidList, TWallSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.TWALL, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, Gird1ErrorSolidList, Gird1SolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, Gird2ErrorSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.GRIDER, girderModuleList)      ''添加第二类梁的计算
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, BoardErrorSolidList, BoardSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.BOARD, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, TYTGErrorSolidList, TYTGSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.TYTG, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YXErrorSolidList, YXSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.YX, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, YPErrorSolidList, YPSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.YP, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, LJYErrorSolidList, LJYSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.LJY, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, StairsErrorSolidList, StairsSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.STAIRS, girderModuleList)
                                    GetAreaGraphyParam(oneGraphy, dtFace, isBottomFace, StairsLandingErrorSolidList, StairsLandingSolidList, axisInfo, ConstNums.RfaFamilyNameOrder.STAIRSLANDINGPLATE, girderModuleList)
                                    If Not girderModuleList Is Nothing AndAlso girderModuleList.Count <> 0 Then
                                        Dim tempGirderModuleInfo As BasicOverObjClass1 = New BasicOverObjClass1
                                        tempGirderModuleInfo.priority = 0
                                        tempGirderModuleInfo.obj = oneGraphy
                                        Dim overObjList As List(Of BasicOverObjClass) = Nothing
                                        ' The beam graphic again enters with priority 0. Only the
                                        ' covered pieces' areas and ids are used below; their
                                        ' priorities are ignored.
                                        GetModuleOverObj(tempGirderModuleInfo, girderModuleList, overObjList)
                                        If Not overObjList Is Nothing AndAlso overObjList.Count <> 0 Then
                                            For Each tempOverObj In overObjList
                                                ' Covered parts are only subtracted from DtArea here
                                                ' and are not split by kind. CalcArea is already in
                                                ' mm², so it is not scaled.
                                                Dim dtArea1 As Double = tempOverObj.obj.CalcArea()
                                                ' Example: with 232,257.6 mm² added for a face and
                                                ' one covered piece of 50,000 mm², DtArea ends at
                                                ' 182,257.6 mm² for that face.
                                                DtArea -= dtArea1
                                                '保存扣减信息
                                                If Not col3DCheckId.Contains(tempOverObj.id.ToString) Then
                                                    col3DCheckId.Add(tempOverObj.id, tempOverObj.id.ToString)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' Same lazy build as in the mould loop. If a non-planar mould face has
                            ' already built the lists, they are reused here unchanged.
                            If isCalcGirderInter = True Then
                                '用于计算梁与梁及其它构件之间的相减关系，当不需要时便不计算
                                YZZInterSolidList = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, colDt, False)
                                YZLInterSolidList = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, colDt, False)
                                YZQInterSolidList = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, colDt, False)
                                YZBInterSolidList = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, colDt, False)
                                YZYTBInterSolidList = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, colDt, False)
                                YZKTBInterSolidList = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, colDt, False)
                                YZLTInterSolidList = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, colDt, False)
                                MeijtDtAreaList = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, colDt, False)
                                DLJCInterSolidList = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, colDt, False)
                                JSJInterSolidList = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, colDt, False)
                                JCLInterSolidList = GetInterSolid(girderInterElem.colInterJCL, girderSolid, colDt, False)
                                TXJCInterSolidList = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, colDt, False)
                                SBJCInterSolidList = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, colDt, False)
                                ZMInterSolidList = GetInterSolid(girderInterElem.colInterZM, girderSolid, colDt, False)
                                PoleInterSolidList = GetInterSolid(girderInterElem.colInterPole, girderSolid, colDt, False)
                                HJDInterSolidList = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, colDt, False)
                                TWallInterSolidList = GetInterSolid(girderInterElem.colInterTWall, girderSolid, colDt, False)
                                Gird1InterSolidList = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, colDt, False)
                                Gird2InterSolidList = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, colDt, False)
                                BoardInterSolidList = GetInterSolid(girderInterElem.colInterBoard, girderSolid, colDt, False)
                                TYTGInterSolidList = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, colDt, False)
                                YXInterSolidList = GetInterSolid(girderInterElem.colInterYX, girderSolid, colDt, False)
                                YPInterSolidList = GetInterSolid(girderInterElem.colInterYP, girderSolid, colDt, False)
                                LJYInterSolidList = GetInterSolid(girderInterElem.colInterLJY, girderSolid, colDt, False)
                                StairsInterSolidList = GetInterSolid(girderInterElem.colInterStairs, girderSolid, colDt, False)
                                StairsLandingInterSolidList = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, colDt, False)
                                isCalcGirderInter = False
                            End If
                            ' GetNeedSubArea returns square metres, so it is scaled by 1000 twice
                            ' to match DtArea's mm², e.g. 0.02 m² removes 20,000 mm².
                            DtArea -= GetNeedSubArea(dtFace, YZZInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZLInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZQInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZBInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZYTBInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZKTBInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YZLTInterSolidList, True) * 1000 * 1000
                            ' MTJ again uses MeijtDtAreaList, the whole-solid list, rather than
                            ' the list the planar path reads.
                            DtArea -= GetNeedSubArea(dtFace, MeijtDtAreaList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, DLJCInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, JSJInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, JCLInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, TXJCInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, SBJCInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, ZMInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, PoleInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, HJDInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, TWallInterSolidList, True) * 1000 * 1000
                            ' Both girder lists are subtracted in turn, as in the mould loop, but
                            ' here they lower DtArea instead of raising interGirderModule.
                            DtArea -= GetNeedSubArea(dtFace, Gird1InterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, Gird2InterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, BoardInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, TYTGInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YXInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, YPInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, LJYInterSolidList, True) * 1000 * 1000
                            DtArea -= GetNeedSubArea(dtFace, StairsInterSolidList, True) * 1000 * 1000
                            ' No element ids are recorded for non-planar ground-beam faces; only
                            ' DtArea is reduced.
                            DtArea -= GetNeedSubArea(dtFace, StairsLandingInterSolidList, True) * 1000 * 1000
                        End If
                    End If
                Next
            End If
        End If
        ' Reports the elements gathered in colDt by every helper for this beam, under calcItem.
        ' This is reached only when no early return was taken.
        AddErrorInfo(curEle, colDt, calcItem)
        ' The per-kind totals come back in this object, while DtArea and col3DCheckId reach the
        ' caller through their ByRef parameters and the shared collection.
        Return girderModuleInfo1
    End Function


#End Region


End Class
