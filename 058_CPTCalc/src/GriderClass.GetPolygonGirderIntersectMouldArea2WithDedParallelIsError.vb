' Measures how much of each of an element's mould faces is covered by surrounding elements, and
' sorts those areas into the category fields of a GirderModuleInfo. It can also total an extra set
' of faces into DtArea, less their covered parts. The element's solid is first intersected and
' differenced against each intersection collection held in girderInterElem. Planar faces are then
' projected to 2D outlines and overlapped against those solids by numbered priority, while
' non-planar faces use GetNeedSubArea on lazily built intersection lists. Element ids are gathered
' for AddErrorInfo, and any geometry failure sets isError and returns Nothing.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit
Imports System.Windows.Forms.TreeView
Imports System.Math
Imports CptLib
Imports CptLib.GlobalFunc
Imports CptLib.clsGeoFunc

Imports CptLib.CalcGeometry
Imports CptLib.CalcGeometry3D
Imports CptLib.clsFloorStair
Imports ElevationLib.MemoryProperDataClass
Imports LockClass.btFy13pd5uf4WC4h18
Imports CptLib.CalcTransform
Imports CptLib.ElemTransform
Imports CptLib.Quantity

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "抹灰及挂瓦条面积计算方法扩展"
    ''' <summary>
    ''' 计算单根梁跟模板相交得到的扩展抹灰面积，不考虑遮挡
    ''' </summary>
    ''' <param name="curEle">计算目标，一般为梁</param>
    ''' <param name="isDedParallel1">是否扣除平行关系的构建（外墙、保温层、散水、基墙）</param>
    ''' <param name="isDedParallel2">是否扣除平行关系的构建（架空板、楼板、压顶、吊顶、空调板、天沟、坡屋面层、坡屋面保温）</param>
    ''' <param name="isDedParallel3">是否扣除平行关系的构建（内墙、女儿墙）</param>
    ''' <param name="isDedUnparallel">是否扣除非平行关系的构建（相交墙）</param>
    ''' <param name="isAddDt">是否加单洞口面积在内</param>
    ''' <param name="mouldFace">模板构建的输入面</param>
    ''' <param name="girderInterElem">梁与3D构建的相交信息</param>
    ''' <param name="isAddBottom">是否计算底面</param>
    ''' <param name="bottomFace">梁的底面</param>
    ''' <param name="col3DCheckId">三维模式下的实体相交id记录集合</param>
    Private Function GetPolygonGirderIntersectMouldArea2(ByVal curEle As Element, ByVal isDedParallel1 As Boolean,
                                                         ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean,
                                                         ByVal isDedUnparallel As Boolean, ByVal isAddDt As Boolean,
                                                         ByVal mouldFace As Collection,
                                                         ByVal girderInterElem As GirderModuleInterElem,
                                                         ByVal isAddBottom As Boolean, ByVal bottomFace As Face,
                                                         ByRef DtArea As Double,
                                                         ByRef col3DCheckId As Collection, ByVal calcItem As String, ByRef isError As Boolean) As GirderModuleInfo
        ' Accumulator for every category. Each field is only ever added to below, so whatever the
        ' new instance starts with is the base of every sum.
        Dim girderModuleInfo As New GirderModuleInfo
        ' No mould faces means nothing to measure, so an empty GirderModuleInfo comes back rather
        ' than Nothing. Callers therefore see Nothing only on the error paths below. In this case
        ' DtArea, col3DCheckId and isError are left untouched and AddErrorInfo is not called.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            Return girderModuleInfo
        End If

        ' The element's own solid. Every intersection and difference step below is taken against
        ' this one solid, and the non-planar fallback reuses it.
        Dim st As Solid = ExtraSolid(curEle)

        Dim col3DCheckTotalId As New Collection
        ' Shared by every intersection call in both the planar and the non-planar set-up, and
        ' finally handed to AddErrorInfo. It is kept apart from the caller's col3DCheckId, which
        ' only receives ids of elements whose pieces survive overlap resolution on some face.
        Dim col3DAllInterId As New Collection
        ' The inter lists are filled only on the non-planar path, when the first curved face is
        ' met. Planar faces use the matching interSolid and diffSolid lists instead. The same trio
        ' of lists repeats for every category below.
        Dim interYZZ As New List(Of SolidInfo)
        Dim diffSolidYZZ As New List(Of SolidInfo)
        Dim interSolidYZZ As New List(Of SolidInfo)

        ' Each YZ category has its own helper that fills a difference list and an intersection
        ' list from the collection stored in girderInterElem.
        Call GetInterAndDiffSolidYZZ(st, girderInterElem.colInterYZZ, diffSolidYZZ, interSolidYZZ, col3DAllInterId, isError)
        ' isError is ByRef and shared by every helper. The check after each call returns Nothing
        ' at the first failure, so later categories are never computed and AddErrorInfo is never
        ' reached.
        If isError Then
            Return Nothing
        End If

        Dim interYZL As New List(Of SolidInfo)
        Dim diffSolidYZL As New List(Of SolidInfo)
        Dim interSolidYZL As New List(Of SolidInfo)

        ' YZL, YZQ, YZB, YZYTB and YZKTB each have a dedicated helper with the same argument order
        ' as the YZZ call above.
        Call GetInterAndDiffSolidYZL(st, girderInterElem.colInterYZL, diffSolidYZL, interSolidYZL, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYZQ As New List(Of SolidInfo)
        Dim diffSolidYZQ As New List(Of SolidInfo)
        Dim interSolidYZQ As New List(Of SolidInfo)

        Call GetInterAndDiffSolidYZQ(st, girderInterElem.colInterYZQ, diffSolidYZQ, interSolidYZQ, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYZB As New List(Of SolidInfo)
        Dim diffSolidYZB As New List(Of SolidInfo)
        Dim interSolidYZB As New List(Of SolidInfo)

        Call GetInterAndDiffSolidYZB(st, girderInterElem.colInterYZB, diffSolidYZB, interSolidYZB, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYZYTB As New List(Of SolidInfo)
        Dim diffSolidYZYTB As New List(Of SolidInfo)
        Dim interSolidYZYTB As New List(Of SolidInfo)

        Call GetInterAndDiffSolidYZYTB(st, girderInterElem.colInterYZYTB, diffSolidYZYTB, interSolidYZYTB, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYZKTB As New List(Of SolidInfo)
        Dim diffSolidYZKTB As New List(Of SolidInfo)
        Dim interSolidYZKTB As New List(Of SolidInfo)

        Call GetInterAndDiffSolidYZKTB(st, girderInterElem.colInterYZKTB, diffSolidYZKTB, interSolidYZKTB, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYZLT As New List(Of SolidInfo)
        Dim diffSolidYZLT As New List(Of SolidInfo)
        Dim interSolidYZLT As New List(Of SolidInfo)

        ' YZLT has no dedicated helper and goes through the generic GetInterAndDiffSolid, which
        ' also serves board, TYTG, YX, YP, LJY and stairs landing below. In the projection, YZLT
        ' still joins the priority-1 group and is sorted by class code with the other YZ lists.
        Call GetInterAndDiffSolid(st, girderInterElem.colInterYZLT, diffSolidYZLT, interSolidYZLT, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interMTJ As New List(Of SolidInfo)
        Dim diffSolidMTJ As New List(Of SolidInfo)
        Dim interSolidMTJ As New List(Of SolidInfo)

        ' MTJ, DLJC, JSJ, JCL, TXJC, SBJC, ZM and Pole all go through GetInterSolid with the same
        ' output lists. In the projection each receives its own priority from 2 to 9, so its
        ' covered area lands in its own field.
        Call GetInterSolid(st, girderInterElem.colInterMTJ, diffSolidMTJ, interSolidMTJ, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interDLJC As New List(Of SolidInfo)
        Dim diffSolidDLJC As New List(Of SolidInfo)
        Dim interSolidDLJC As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterDLJC, diffSolidDLJC, interSolidDLJC, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interJSJ As New List(Of SolidInfo)
        Dim diffSolidJSJ As New List(Of SolidInfo)
        Dim interSolidJSJ As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterJSJ, diffSolidJSJ, interSolidJSJ, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interJCL As New List(Of SolidInfo)
        Dim diffSolidJCL As New List(Of SolidInfo)
        Dim interSolidJCL As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterJCL, diffSolidJCL, interSolidJCL, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interTXJC As New List(Of SolidInfo)
        Dim diffSolidTXJC As New List(Of SolidInfo)
        Dim interSolidTXJC As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterTXJC, diffSolidTXJC, interSolidTXJC, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interSBJC As New List(Of SolidInfo)
        Dim diffSolidSBJC As New List(Of SolidInfo)
        Dim interSolidSBJC As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterSBJC, diffSolidSBJC, interSolidSBJC, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interZM As New List(Of SolidInfo)
        Dim diffSolidZM As New List(Of SolidInfo)
        Dim interSolidZM As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterZM, diffSolidZM, interSolidZM, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        ' Pole is the last GetInterSolid category before HJD and maps to priority 9 and
        ' interPoleModule.
        Dim interPole As New List(Of SolidInfo)
        Dim diffSolidPole As New List(Of SolidInfo)
        Dim interSolidPole As New List(Of SolidInfo)

        Call GetInterSolid(st, girderInterElem.colInterPole, diffSolidPole, interSolidPole, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If


        Dim interHJD As New List(Of SolidInfo)
        Dim diffSolidHJD As New List(Of SolidInfo)
        Dim interSolidHJD As New List(Of SolidInfo)

        ' HJD has a dedicated helper here and again on the non-planar path. Its pieces use
        ' priority 10.
        Call GetInterSolidHJD(st, girderInterElem.colInterHJD, diffSolidHJD, interSolidHJD, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interTWall As New List(Of SolidInfo)
        Dim diffSolidTWall As New List(Of SolidInfo)
        Dim interSolidTWall As New List(Of SolidInfo)

        ' Only this wall step receives the four deduction flags. isDedParallel1-3 and
        ' isDedUnparallel can therefore only shape the TWall lists, and through them
        ' interTWallModule, on planar faces.
        Call GetInterAndDiffSolid2(st, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, diffSolidTWall, interSolidTWall, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        '梁与梁
        Dim interGirder1 As New List(Of SolidInfo)
        Dim diffSolidGirder1 As New List(Of SolidInfo)
        Dim interSolidGirder1 As New List(Of SolidInfo)

        ' Girder1 uses the generic GetInterSolid. Girder2 below uses GetInterAndDiffSolid1. Both
        ' feed priority 12 and add into the single interGirderModule field.
        Call GetInterSolid(st, girderInterElem.colInterGirder1, diffSolidGirder1, interSolidGirder1, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If
        Dim interGirder2 As New List(Of SolidInfo)
        Dim diffSolidGirder2 As New List(Of SolidInfo)
        Dim interSolidGirder2 As New List(Of SolidInfo)

        Call GetInterAndDiffSolid1(st, girderInterElem.colInterGirder2, diffSolidGirder2, interSolidGirder2, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        '梁与板
        Dim interBoard As New List(Of SolidInfo)
        Dim diffSolidBoard As New List(Of SolidInfo)
        Dim interSolidBoard As New List(Of SolidInfo)

        ' Board, TYTG, YX, YP and LJY share the generic GetInterAndDiffSolid and take priorities
        ' 13 to 17.
        Call GetInterAndDiffSolid(st, girderInterElem.colInterBoard, diffSolidBoard, interSolidBoard, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interTYTG As New List(Of SolidInfo)
        Dim diffSolidTYTG As New List(Of SolidInfo)
        Dim interSolidTYTG As New List(Of SolidInfo)

        Call GetInterAndDiffSolid(st, girderInterElem.colInterTYTG, diffSolidTYTG, interSolidTYTG, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYX As New List(Of SolidInfo)
        Dim diffSolidYX As New List(Of SolidInfo)
        Dim interSolidYX As New List(Of SolidInfo)

        Call GetInterAndDiffSolid(st, girderInterElem.colInterYX, diffSolidYX, interSolidYX, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interYP As New List(Of SolidInfo)
        Dim diffSolidYP As New List(Of SolidInfo)
        Dim interSolidYP As New List(Of SolidInfo)

        Call GetInterAndDiffSolid(st, girderInterElem.colInterYP, diffSolidYP, interSolidYP, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        Dim interLJY As New List(Of SolidInfo)
        Dim diffSolidLJY As New List(Of SolidInfo)
        Dim interSolidLJY As New List(Of SolidInfo)

        Call GetInterAndDiffSolid(st, girderInterElem.colInterLJY, diffSolidLJY, interSolidLJY, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        '梁与楼梯
        Dim interStairs As New List(Of SolidInfo)
        Dim diffSolidStairs As New List(Of SolidInfo)
        Dim interSolidStairs As New List(Of SolidInfo)

        ' Stairs have their own helper on the planar path but fall back to GetInterSolid on the
        ' curved path.
        Call GetInterAndDiffSolidStair(st, girderInterElem.colInterStairs, diffSolidStairs, interSolidStairs, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        '梁与楼梯平台
        Dim interStairsLanding As New List(Of SolidInfo)
        Dim diffSolidStairsLanding As New List(Of SolidInfo)
        Dim interSolidStairsLanding As New List(Of SolidInfo)

        ' Stairs landing is the last category and takes priority 19.
        Call GetInterAndDiffSolid(st, girderInterElem.colInterStairsLanding, diffSolidStairsLanding, interSolidStairsLanding, col3DAllInterId, isError)
        If isError Then
            Return Nothing
        End If

        ' Local frame values shared by both face loops. After each successful
        ' GetRelativeCoordinate call they are copied into the single axisInfo, so axisInfo always
        ' describes the face most recently passed.
        Dim axisXLine As Line = Nothing
        Dim axisYLine As Line = Nothing
        Dim originPoint As XYZ = Nothing
        Dim vectorXDir As XYZ = Nothing
        Dim vectorYDir As XYZ = Nothing
        ' Neither distance is changed anywhere in this method, so every axisInfo gets xRef and
        ' yRef of 0.
        Dim leftDisToOrigin As Double = 0
        Dim rightDisToOrigin As Double = 0
        ' Reference string passed to every GetRelativeCoordinate call and copied into
        ' axisInfo.xyzRef. Its value comes from the library lookup and is not examined here.
        Dim xyzRef As String = kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        ' One AxisInformation instance is reused for every planar face in both loops. All eight
        ' fields assigned below are rewritten before each projection.
        Dim axisInfo As New MTJClass.AxisInformation
        ' Shared by both face loops. The non-planar intersection lists are built on the first
        ' curved face met anywhere, whether in the mould loop or the single-hole loop, and are
        ' then reused for every later curved face.
        Dim isFirst As Boolean = True
        ' Each face takes one of two routes. Planar faces become 2D outlines that are overlapped
        ' against the solids by priority. Any other face type is measured directly with
        ' GetNeedSubArea against the intersection solids.
        For Each curFaceItem As Face In mouldFace
            ' The normal is sampled at UV (0.5, 0.5), and a Z component within PRECISION of +1 or
            ' -1 marks a horizontal face. For example, a soffit normal of (0, 0, -1) gives Abs(-1
            ' + 1) = 0 and counts as horizontal, while a side face with Z = 0 gives 1 in both
            ' tests and stays False.
            Dim isParallelFace As Boolean = False
            '断定平行于水平面的面
            If (Abs(curFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) _
                OrElse (Abs(curFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                isParallelFace = True
            End If

            ' The face passed as bottomFace is skipped unless isAddBottom is set, and every other
            ' face is processed. When bottomFace is Nothing, no mould face equals it and all faces
            ' pass.
            If isAddBottom OrElse Not curFaceItem.Equals(bottomFace) Then
                If TypeOf curFaceItem Is PlanarFace Then '如果是平面
                    ' A planar face for which no local frame can be built is dropped entirely,
                    ' contributing neither area nor ids.
                    If CalcGeometry3D.GetRelativeCoordinate(curFaceItem, axisXLine, axisYLine, originPoint, vectorXDir, vectorYDir, xyzRef) Then
                        ' All eight fields are overwritten here, so no frame data from an earlier
                        ' face can leak into this projection.
                        axisInfo.axisX = axisXLine
                        axisInfo.axisY = axisYLine
                        axisInfo.originPt = originPoint
                        axisInfo.vectorX = vectorXDir
                        axisInfo.vectorY = vectorYDir
                        axisInfo.yRef = rightDisToOrigin
                        axisInfo.xRef = leftDisToOrigin
                        axisInfo.xyzRef = xyzRef
                        ' One face can yield several outlines, each possibly with holes, and each
                        ' outline is resolved and measured separately.
                        Dim faceGrahy As GraphicsWithHole() = Nothing
                        ' Horizontal faces use the overload without axisInfo. Other planar faces
                        ' are laid flat through the local frame just built.
                        If isParallelFace Then
                            TransformFaceToAreaGraphy(curFaceItem, faceGrahy)
                        Else
                            TransformFaceToAreaGraphy(curFaceItem, axisInfo, faceGrahy)
                        End If

                        ' A projection that produces Nothing leaves this face with no
                        ' contribution.
                        If faceGrahy IsNot Nothing Then
                            For Each faceGraphyItem In faceGrahy
                                ' Starts as Nothing for each outline and collects covering pieces
                                ' from all the GetAreaGraphyParam calls that follow. Pieces from
                                ' different outlines or faces therefore never mix.
                                Dim lstGraphyWithHoleOverObj As List(Of BasicOverObjClass1) = Nothing
                                ' Priority 1 is shared by seven lists: YZZ, YZL, YZQ, YZB, YZYTB,
                                ' YZKTB and YZLT. Their pieces are told apart later by the class
                                ' code of the element id, not by the priority.
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZZ, diffSolidYZZ, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZL, diffSolidYZL, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZQ, diffSolidYZQ, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZB, diffSolidYZB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZYTB, diffSolidYZYTB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZKTB, diffSolidYZKTB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYZLT, diffSolidYZLT, axisInfo, 1, lstGraphyWithHoleOverObj)
                                ' From MTJ on, each category has its own priority from 2 to 19,
                                ' and the Select Case below maps each number to one field. The
                                ' numbers here and the cases there must stay in step when a
                                ' category is added or moved.
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidMTJ, diffSolidMTJ, axisInfo, 2, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidDLJC, diffSolidDLJC, axisInfo, 3, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidJSJ, diffSolidJSJ, axisInfo, 4, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidJCL, diffSolidJCL, axisInfo, 5, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidTXJC, diffSolidTXJC, axisInfo, 6, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidSBJC, diffSolidSBJC, axisInfo, 7, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidZM, diffSolidZM, axisInfo, 8, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidPole, diffSolidPole, axisInfo, 9, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidHJD, diffSolidHJD, axisInfo, 10, lstGraphyWithHoleOverObj)
                                ' TWall pieces come from lists already filtered by the deduction
                                ' flags and use priority 11.
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidTWall, diffSolidTWall, axisInfo, 11, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidGirder1, diffSolidGirder1, axisInfo, 12, lstGraphyWithHoleOverObj)
                                ' Girder2 enters with only its intersection solids, through the
                                ' overload that takes no difference list. It shares priority 12
                                ' with Girder1.
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidGirder2, axisInfo, 12, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidBoard, diffSolidBoard, axisInfo, 13, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidTYTG, diffSolidTYTG, axisInfo, 14, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYX, diffSolidYX, axisInfo, 15, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidYP, diffSolidYP, axisInfo, 16, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidLJY, diffSolidLJY, axisInfo, 17, lstGraphyWithHoleOverObj)
                                ' Stairs and stairs landing close the sequence with priorities 18
                                ' and 19.
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidStairs, diffSolidStairs, axisInfo, 18, lstGraphyWithHoleOverObj)
                                Call GetAreaGraphyParam(faceGraphyItem, curFaceItem, isParallelFace, interSolidStairsLanding, diffSolidStairsLanding, axisInfo, 19, lstGraphyWithHoleOverObj)
                                ' Overlap is resolved only when at least one category contributed
                                ' a piece. An uncovered outline adds nothing and records no ids.
                                If lstGraphyWithHoleOverObj IsNot Nothing AndAlso lstGraphyWithHoleOverObj.Count <> 0 Then
                                    ' The outline itself enters with priority 0. No category uses
                                    ' that number and the Select Case has no case for it, so it
                                    ' can never be counted as a covering piece.
                                    Dim faceOverObj As New BasicOverObjClass1
                                    faceOverObj.priority = 0
                                    faceOverObj.obj = faceGraphyItem
                                    Dim resLst As List(Of BasicOverObjClass) = Nothing
                                    ' resLst holds the resolved pieces. Each carries a priority,
                                    ' an element id and a graphic whose area is measured.
                                    Call GetModuleOverObj(faceOverObj, lstGraphyWithHoleOverObj, resLst)
                                    If resLst IsNot Nothing AndAlso resLst.Count <> 0 Then
                                        For Each rItem In resLst
                                            ' CalcArea is divided by a million, so a piece
                                            ' measuring 2,400,000 becomes 2.4. If the outlines are
                                            ' in millimetres, this yields square metres.
                                            Dim curArea As Double = rItem.obj.CalcArea() / 1000 / 1000
                                            ' A priority with no matching case changes no field,
                                            ' but its id is still recorded below.
                                            Select Case rItem.priority
                                                Case 1
                                                    ' For priority 1, the element's class code is read
                                                    ' from the document by id, and the comparison chain
                                                    ' picks one of eight YZ fields. Two different codes
                                                    ' both map to interYZQModule, and a code matching
                                                    ' none adds nothing. interYZNEQModule has no solid
                                                    ' list of its own and is reached only through this
                                                    ' check.
                                                    Dim classCode As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(rItem.id)),
                                                                                                                          m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                                    If classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11722) Then
                                                        girderModuleInfo.interYZLModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11732) OrElse
                                                        classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11744) Then
                                                        girderModuleInfo.interYZQModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11756) Then
                                                        girderModuleInfo.interYZNEQModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11688) Then
                                                        girderModuleInfo.interYZBModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11674) Then
                                                        girderModuleInfo.interYZYTBModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11698) Then
                                                        girderModuleInfo.interYZKTBModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(11712) Then
                                                        girderModuleInfo.interYZZModule += curArea
                                                    ElseIf classCode = kgbOBx7BanbFa22Hp9.ol99ukmDA(12690) Then
                                                        girderModuleInfo.interYZLTModule += curArea
                                                    End If
                                                Case 2
                                                    girderModuleInfo.interMTJModule += curArea
                                                Case 3
                                                    girderModuleInfo.interDLJCModule += curArea
                                                Case 4
                                                    girderModuleInfo.interJSJModule += curArea
                                                Case 5
                                                    girderModuleInfo.interJCLModule += curArea
                                                Case 6
                                                    girderModuleInfo.interTXJCModule += curArea
                                                Case 7
                                                    girderModuleInfo.interSBJCModule += curArea
                                                Case 8
                                                    girderModuleInfo.interZMModule += curArea
                                                Case 9
                                                    girderModuleInfo.interPoleModule += curArea
                                                Case 10
                                                    girderModuleInfo.interHJDModule += curArea
                                                Case 11
                                                    girderModuleInfo.interTWallModule += curArea
                                                ' Case 12 gathers both girder lists into one field.
                                                Case 12
                                                    girderModuleInfo.interGirderModule += curArea
                                                Case 13
                                                    girderModuleInfo.interBoardModule += curArea
                                                Case 14
                                                    girderModuleInfo.interTYTGModule += curArea
                                                Case 15
                                                    girderModuleInfo.interYXModule += curArea
                                                Case 16
                                                    girderModuleInfo.interYPModule += curArea
                                                Case 17
                                                    girderModuleInfo.interLJYModule += curArea
                                                Case 18
                                                    girderModuleInfo.interStairsModule += curArea
                                                Case 19
                                                    girderModuleInfo.interStairsLandingModule += curArea
                                            End Select
                                            ' Collection.Add throws on a duplicate key, so the id
                                            ' string is checked first. Each covering element is
                                            ' therefore recorded once in the caller's
                                            ' col3DCheckId, however many faces or outlines it
                                            ' covers.
                                            If Not col3DCheckId.Contains(rItem.id.ToString) Then
                                                Call col3DCheckId.Add(rItem.id, rItem.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Each category is built with its own error flag, so every category is
                    ' attempted before the single combined check decides whether to abort.
                    If isFirst Then
                        Dim interColYZZ As Collection = girderInterElem.colInterYZZ
                        Dim isErrYZZ As Boolean = False
                        ' The non-planar helpers take the collection first and the solid second,
                        ' the reverse of the planar-path helpers, and they return the list rather
                        ' than filling one.
                        interYZZ = GetInterSolidYZZ(interColYZZ, st, col3DAllInterId, isErrYZZ)

                        Dim interColYZL As Collection = girderInterElem.colInterYZL
                        Dim isErrYZL As Boolean = False
                        interYZL = GetInterSolidYZL(interColYZL, st, col3DAllInterId, isErrYZL)

                        Dim interColYZQ As Collection = girderInterElem.colInterYZQ
                        Dim isErrYZQ As Boolean = False
                        interYZQ = GetInterSolidYZQ(interColYZQ, st, col3DAllInterId, isErrYZQ)

                        Dim interColYZB As Collection = girderInterElem.colInterYZB
                        Dim isErrYZB As Boolean = False
                        interYZB = GetInterSolidYZB(interColYZB, st, col3DAllInterId, isErrYZB)

                        Dim interColYZYTB As Collection = girderInterElem.colInterYZYTB
                        Dim isErrYZYTB As Boolean = False
                        interYZYTB = GetInterSolidYZYTB(interColYZYTB, st, col3DAllInterId, isErrYZYTB)

                        Dim interColYZKTB As Collection = girderInterElem.colInterYZKTB
                        Dim isErrYZKTB As Boolean = False
                        interYZKTB = GetInterSolidYZKTB(interColYZKTB, st, col3DAllInterId, isErrYZKTB)

                        Dim interColYZLT As Collection = girderInterElem.colInterYZLT
                        Dim isErrYZLT As Boolean = False
                        ' YZLT and every later category except HJD use the generic GetInterSolid
                        ' here, including those that had dedicated or difference-producing helpers
                        ' on the planar path.
                        interYZLT = GetInterSolid(interColYZLT, st, col3DAllInterId, isErrYZLT)

                        Dim interColMTJ As Collection = girderInterElem.colInterMTJ
                        Dim isErrMTJ As Boolean = False
                        interMTJ = GetInterSolid(interColMTJ, st, col3DAllInterId, isErrMTJ)

                        Dim interColDLJC As Collection = girderInterElem.colInterDLJC
                        Dim isErrDLJC As Boolean = False
                        interDLJC = GetInterSolid(interColDLJC, st, col3DAllInterId, isErrDLJC)


                        Dim interColJSJ As Collection = girderInterElem.colInterJSJ
                        Dim isErrJSJ As Boolean = False
                        interJSJ = GetInterSolid(interColJSJ, st, col3DAllInterId, isErrJSJ)

                        Dim interColJCL As Collection = girderInterElem.colInterJCL
                        Dim isErrJCL As Boolean = False
                        interJCL = GetInterSolid(interColJCL, st, col3DAllInterId, isErrJCL)

                        Dim interColTXJC As Collection = girderInterElem.colInterTXJC
                        Dim isErrTXJC As Boolean = False
                        interTXJC = GetInterSolid(interColTXJC, st, col3DAllInterId, isErrTXJC)

                        Dim interColSBJC As Collection = girderInterElem.colInterSBJC
                        Dim isErrSBJC As Boolean = False
                        interSBJC = GetInterSolid(interColSBJC, st, col3DAllInterId, isErrSBJC)

                        Dim interColZM As Collection = girderInterElem.colInterZM
                        Dim isErrZM As Boolean = False
                        interZM = GetInterSolid(interColZM, st, col3DAllInterId, isErrZM)

                        Dim interColPole As Collection = girderInterElem.colInterPole
                        Dim isErrPole As Boolean = False
                        interPole = GetInterSolid(interColPole, st, col3DAllInterId, isErrPole)

                        Dim interColHJD As Collection = girderInterElem.colInterHJD
                        Dim isErrHJD As Boolean = False
                        interHJD = GetInterSolidHJD(interColHJD, st, col3DAllInterId, isErrHJD)

                        Dim interColTWall As Collection = girderInterElem.colInterTWall
                        Dim isErrTWall As Boolean = False
                        ' The curved-face TWall list comes from plain GetInterSolid, so the four
                        ' deduction flags play no part for non-planar faces.
                        interTWall = GetInterSolid(interColTWall, st, col3DAllInterId, isErrTWall)

                        '梁与梁
                        Dim interColGirder1 As Collection = girderInterElem.colInterGirder1
                        Dim isErrGirder1 As Boolean = False
                        interGirder1 = GetInterSolid(interColGirder1, st, col3DAllInterId, isErrGirder1)

                        '梁与梁
                        Dim interColGirder2 As Collection = girderInterElem.colInterGirder2
                        Dim isErrGirder2 As Boolean = False
                        ' Girder2 uses GetInterSolid here, while the planar set-up used
                        ' GetInterAndDiffSolid1.
                        interGirder2 = GetInterSolid(interColGirder2, st, col3DAllInterId, isErrGirder2)

                        '梁与板
                        Dim interColBoard As Collection = girderInterElem.colInterBoard
                        Dim isErrBoard As Boolean = False
                        interBoard = GetInterSolid(interColBoard, st, col3DAllInterId, isErrBoard)

                        Dim interColTYTG As Collection = girderInterElem.colInterTYTG
                        Dim isErrTYTG As Boolean = False
                        interTYTG = GetInterSolid(interColTYTG, st, col3DAllInterId, isErrTYTG)
                        Dim interColYX As Collection = girderInterElem.colInterYX
                        Dim isErrYX As Boolean = False
                        interYX = GetInterSolid(interColYX, st, col3DAllInterId, isErrYX)
                        Dim interColYP As Collection = girderInterElem.colInterYP
                        Dim isErrYP As Boolean = False
                        interYP = GetInterSolid(interColYP, st, col3DAllInterId, isErrYP)
                        Dim interColLJY As Collection = girderInterElem.colInterLJY
                        Dim isErrLJY As Boolean = False
                        interLJY = GetInterSolid(interColLJY, st, col3DAllInterId, isErrLJY)
                        '梁与楼梯
                        Dim interColStairs As Collection = girderInterElem.colInterStairs
                        Dim isErrStairs As Boolean = False
                        interStairs = GetInterSolid(interColStairs, st, col3DAllInterId, isErrStairs)
                        '梁与楼梯平台
                        Dim interColStairsLanding As Collection = girderInterElem.colInterStairsLanding
                        Dim isErrStairsLanding As Boolean = False
                        interStairsLanding = GetInterSolid(interColStairsLanding, st, col3DAllInterId, isErrStairsLanding)
                        ' A failure in any one of the 26 categories aborts the method. isError is
                        ' set and Nothing is returned, which discards the sums gathered for
                        ' earlier faces and skips AddErrorInfo.
                        If isErrYZZ OrElse isErrYZL OrElse isErrYZQ OrElse isErrYZB OrElse isErrYZYTB OrElse isErrYZKTB OrElse
                            isErrYZLT OrElse isErrMTJ OrElse isErrDLJC OrElse isErrJSJ OrElse isErrJCL OrElse isErrTXJC OrElse
                            isErrSBJC OrElse isErrZM OrElse isErrPole OrElse isErrHJD OrElse isErrTWall OrElse isErrGirder1 OrElse
                            isErrGirder2 OrElse isErrBoard OrElse isErrTYTG OrElse isErrYX OrElse isErrYP OrElse isErrLJY OrElse
                            isErrStairs OrElse isErrStairsLanding Then
                            isError = True
                            Return Nothing
                        End If
                        ' Cleared only after a clean build, so the lists are marked ready only
                        ' when every category succeeded.
                        isFirst = False
                    End If
                    ' On this path each YZ list goes straight to its own field, with no class-code
                    ' sorting, so nothing reaches interYZNEQModule. GetNeedSubArea's result is
                    ' added unscaled. The single-hole loop multiplies the same call by 1000 *
                    ' 1000, the inverse of the planar path's division.
                    girderModuleInfo.interYZZModule = girderModuleInfo.interYZZModule + GetNeedSubArea(curFaceItem, interYZZ, True)

                    girderModuleInfo.interYZLModule = girderModuleInfo.interYZLModule + GetNeedSubArea(curFaceItem, interYZL, True)

                    girderModuleInfo.interYZQModule = girderModuleInfo.interYZQModule + GetNeedSubArea(curFaceItem, interYZQ, True)

                    girderModuleInfo.interYZBModule = girderModuleInfo.interYZBModule + GetNeedSubArea(curFaceItem, interYZB, True)

                    girderModuleInfo.interYZYTBModule = girderModuleInfo.interYZYTBModule + GetNeedSubArea(curFaceItem, interYZYTB, True)

                    girderModuleInfo.interYZKTBModule = girderModuleInfo.interYZKTBModule + GetNeedSubArea(curFaceItem, interYZKTB, True)

                    ' interYZLT feeds interYZLTModule directly here, whereas on the planar path
                    ' YZLT pieces go wherever their class code sends them.
                    girderModuleInfo.interYZLTModule = girderModuleInfo.interYZLTModule + GetNeedSubArea(curFaceItem, interYZLT, True)

                    girderModuleInfo.interMTJModule = girderModuleInfo.interMTJModule + GetNeedSubArea(curFaceItem, interMTJ, True)

                    girderModuleInfo.interDLJCModule = girderModuleInfo.interDLJCModule + GetNeedSubArea(curFaceItem, interDLJC, True)

                    girderModuleInfo.interJSJModule = girderModuleInfo.interJSJModule + GetNeedSubArea(curFaceItem, interJSJ, True)

                    girderModuleInfo.interJCLModule = girderModuleInfo.interJCLModule + GetNeedSubArea(curFaceItem, interJCL, True)


                    girderModuleInfo.interTXJCModule = girderModuleInfo.interTXJCModule + GetNeedSubArea(curFaceItem, interTXJC, True)

                    girderModuleInfo.interSBJCModule = girderModuleInfo.interSBJCModule + GetNeedSubArea(curFaceItem, interSBJC, True)


                    girderModuleInfo.interZMModule = girderModuleInfo.interZMModule + GetNeedSubArea(curFaceItem, interZM, True)

                    girderModuleInfo.interPoleModule = girderModuleInfo.interPoleModule + GetNeedSubArea(curFaceItem, interPole, True)

                    girderModuleInfo.interHJDModule = girderModuleInfo.interHJDModule + GetNeedSubArea(curFaceItem, interHJD, True)

                    ' TWall is measured against unfiltered intersections on curved faces.
                    girderModuleInfo.interTWallModule = girderModuleInfo.interTWallModule + GetNeedSubArea(curFaceItem, interTWall, True)

                    '梁与梁
                    girderModuleInfo.interGirderModule = girderModuleInfo.interGirderModule + GetNeedSubArea(curFaceItem, interGirder1, True)

                    '梁与梁
                    girderModuleInfo.interGirderModule = girderModuleInfo.interGirderModule + GetNeedSubArea(curFaceItem, interGirder2, True)

                    '梁与板
                    girderModuleInfo.interBoardModule = girderModuleInfo.interBoardModule + GetNeedSubArea(curFaceItem, interBoard, True)

                    ' The remaining categories each add to their one field. Both girder lists
                    ' above add into interGirderModule, matching Case 12 on the planar path.
                    girderModuleInfo.interTYTGModule = girderModuleInfo.interTYTGModule + GetNeedSubArea(curFaceItem, interTYTG, True)
                    girderModuleInfo.interYXModule = girderModuleInfo.interYXModule + GetNeedSubArea(curFaceItem, interYX, True)
                    girderModuleInfo.interYPModule = girderModuleInfo.interYPModule + GetNeedSubArea(curFaceItem, interYP, True)
                    girderModuleInfo.interLJYModule = girderModuleInfo.interLJYModule + GetNeedSubArea(curFaceItem, interLJY, True)
                    '梁与楼梯
                    girderModuleInfo.interStairsModule = girderModuleInfo.interStairsModule + GetNeedSubArea(curFaceItem, interStairs, True)
                    '梁与楼梯平台
                    girderModuleInfo.interStairsLandingModule = girderModuleInfo.interStairsLandingModule + GetNeedSubArea(curFaceItem, interStairsLanding, True)
                End If
            End If
        Next

        '计算单洞口面积
        If isAddDt Then
            ' Collects the class members leftPf and rightPf. Either one is left out when it is
            ' Nothing, so the list can hold zero, one or two faces.
            Dim dtLst As New Collection
            If leftPf IsNot Nothing Then
                dtLst.Add(leftPf)
            End If
            If rightPf IsNot Nothing Then
                dtLst.Add(rightPf)
            End If
            ' GetEqualAppointSizeFace returns the faces of curEle that it matches against dtLst,
            ' and only those faces are measured into DtArea.
            Dim dtOutLst As Collection = CalcGeometry3D.GetEqualAppointSizeFace(curEle, dtLst)
            ' A result of Nothing or an empty result leaves DtArea unchanged.
            If dtOutLst IsNot Nothing AndAlso dtOutLst.Count > 0 Then
                For Each dtItem As Face In dtOutLst
                    ' Face.Area is in Revit's internal square feet, and multiplying by 304.8 twice
                    ' gives square millimetres. For example, 0.5 ft² adds 0.5 × 92903.04 =
                    ' 46451.52. DtArea is ByRef and never reset here, so the caller's starting
                    ' value is carried forward.
                    DtArea = DtArea + dtItem.Area * 304.8 * 304.8

                    '断定平行于水平面的面
                    Dim isParallelSurface As Boolean = False
                    ' Same horizontality test as the mould loop: Z of the normal at UV (0.5, 0.5)
                    ' within PRECISION of +1 or -1.
                    If (Abs(dtItem.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) _
                        OrElse (Abs(dtItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION) Then
                        isParallelSurface = True
                    End If

                    ' The bottom-face rule of the mould loop applies here too. A face equal to
                    ' bottomFace is measured only when isAddBottom is set, although its gross area
                    ' has already been added above.
                    If isAddBottom OrElse Not dtItem.Equals(bottomFace) Then
                        If TypeOf dtItem Is PlanarFace Then '如果是平面
                            ' Frame set-up is identical to the mould loop and reuses the same axis
                            ' variables and axisInfo.
                            If CalcGeometry3D.GetRelativeCoordinate(dtItem, axisXLine, axisYLine, originPoint, vectorXDir, vectorYDir, xyzRef) Then
                                axisInfo.axisX = axisXLine
                                axisInfo.axisY = axisYLine
                                axisInfo.originPt = originPoint
                                axisInfo.vectorX = vectorXDir
                                axisInfo.vectorY = vectorYDir
                                axisInfo.yRef = rightDisToOrigin
                                axisInfo.xRef = leftDisToOrigin
                                axisInfo.xyzRef = xyzRef
                                Dim faceGrahy As GraphicsWithHole() = Nothing
                                If isParallelSurface Then
                                    TransformFaceToAreaGraphy(dtItem, faceGrahy)
                                Else
                                    TransformFaceToAreaGraphy(dtItem, axisInfo, faceGrahy)
                                End If
                                If faceGrahy IsNot Nothing Then
                                    For Each faceGraphyItem In faceGrahy
                                        Dim lstGraphyWithHoleOverObj As List(Of BasicOverObjClass1) = Nothing
                                        ' The same priority calls as the mould loop. Here,
                                        ' however, the numbers only matter to GetModuleOverObj,
                                        ' since every resolved piece is subtracted from DtArea
                                        ' whatever its category.
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZZ, diffSolidYZZ, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZL, diffSolidYZL, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZQ, diffSolidYZQ, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZB, diffSolidYZB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZYTB, diffSolidYZYTB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZKTB, diffSolidYZKTB, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYZLT, diffSolidYZLT, axisInfo, 1, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidMTJ, diffSolidMTJ, axisInfo, 2, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidDLJC, diffSolidDLJC, axisInfo, 3, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidJSJ, diffSolidJSJ, axisInfo, 4, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidJCL, diffSolidJCL, axisInfo, 5, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidTXJC, diffSolidTXJC, axisInfo, 6, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidSBJC, diffSolidSBJC, axisInfo, 7, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidZM, diffSolidZM, axisInfo, 8, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidPole, diffSolidPole, axisInfo, 9, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidHJD, diffSolidHJD, axisInfo, 10, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidTWall, diffSolidTWall, axisInfo, 11, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidGirder1, diffSolidGirder1, axisInfo, 12, lstGraphyWithHoleOverObj)
                                        ' Girder2 goes through GetAreaGraphyParam1 in this loop,
                                        ' whereas the mould loop calls the GetAreaGraphyParam
                                        ' overload without a difference list.
                                        Call GetAreaGraphyParam1(faceGraphyItem, dtItem, isParallelSurface, interSolidGirder2, axisInfo, 12, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidBoard, diffSolidBoard, axisInfo, 13, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidTYTG, diffSolidTYTG, axisInfo, 14, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYX, diffSolidYX, axisInfo, 15, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidYP, diffSolidYP, axisInfo, 16, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidLJY, diffSolidLJY, axisInfo, 17, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidStairs, diffSolidStairs, axisInfo, 18, lstGraphyWithHoleOverObj)
                                        Call GetAreaGraphyParam(faceGraphyItem, dtItem, isParallelSurface, interSolidStairsLanding, diffSolidStairsLanding, axisInfo, 19, lstGraphyWithHoleOverObj)


                                        ' With no covering pieces the single-hole face keeps its
                                        ' full area in DtArea.
                                        If lstGraphyWithHoleOverObj IsNot Nothing AndAlso lstGraphyWithHoleOverObj.Count <> 0 Then
                                            Dim faceOverObj As New BasicOverObjClass1
                                            faceOverObj.priority = 0
                                            faceOverObj.obj = faceGraphyItem
                                            Dim resLst As List(Of BasicOverObjClass) = Nothing
                                            Call GetModuleOverObj(faceOverObj, lstGraphyWithHoleOverObj, resLst)
                                            If resLst IsNot Nothing AndAlso resLst.Count <> 0 Then
                                                For Each rItem In resLst
                                                    ' The piece area is subtracted as CalcArea returns
                                                    ' it, with no divisor, unlike the mould loop's
                                                    ' division by a million.
                                                    Dim curArea As Double = rItem.obj.CalcArea()
                                                    DtArea = DtArea - curArea

                                                    ' Covering ids from this loop join the same
                                                    ' col3DCheckId, again guarded against duplicate
                                                    ' keys.
                                                    If Not col3DCheckId.Contains(rItem.id.ToString) Then
                                                        Call col3DCheckId.Add(rItem.id, rItem.id.ToString)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' If the mould loop already met a curved face, isFirst is False and
                            ' its lists are reused. Otherwise they are built here on the first
                            ' curved single-hole face.
                            If isFirst Then
                                Dim interColYZZ As Collection = girderInterElem.colInterYZZ
                                Dim isErrYZZ As Boolean = False
                                interYZZ = GetInterSolidYZZ(interColYZZ, st, col3DAllInterId, isErrYZZ)

                                Dim interColYZL As Collection = girderInterElem.colInterYZL
                                Dim isErrYZL As Boolean = False
                                interYZL = GetInterSolidYZL(interColYZL, st, col3DAllInterId, isErrYZL)

                                Dim interColYZQ As Collection = girderInterElem.colInterYZQ
                                Dim isErrYZQ As Boolean = False
                                interYZQ = GetInterSolidYZQ(interColYZQ, st, col3DAllInterId, isErrYZQ)

                                Dim interColYZB As Collection = girderInterElem.colInterYZB
                                Dim isErrYZB As Boolean = False
                                interYZB = GetInterSolidYZB(interColYZB, st, col3DAllInterId, isErrYZB)

                                Dim interColYZYTB As Collection = girderInterElem.colInterYZYTB
                                Dim isErrYZYTB As Boolean = False
                                interYZYTB = GetInterSolidYZYTB(interColYZYTB, st, col3DAllInterId, isErrYZYTB)

                                Dim interColYZKTB As Collection = girderInterElem.colInterYZKTB
                                Dim isErrYZKTB As Boolean = False
                                interYZKTB = GetInterSolidYZKTB(interColYZKTB, st, col3DAllInterId, isErrYZKTB)

                                Dim interColYZLT As Collection = girderInterElem.colInterYZLT
                                Dim isErrYZLT As Boolean = False
                                interYZLT = GetInterSolid(interColYZLT, st, col3DAllInterId, isErrYZLT)

                                Dim interColMTJ As Collection = girderInterElem.colInterMTJ
                                Dim isErrMTJ As Boolean = False
                                interMTJ = GetInterSolid(interColMTJ, st, col3DAllInterId, isErrMTJ)

                                Dim interColDLJC As Collection = girderInterElem.colInterDLJC
                                Dim isErrDLJC As Boolean = False
                                interDLJC = GetInterSolid(interColDLJC, st, col3DAllInterId, isErrDLJC)


                                Dim interColJSJ As Collection = girderInterElem.colInterJSJ
                                Dim isErrJSJ As Boolean = False
                                interJSJ = GetInterSolid(interColJSJ, st, col3DAllInterId, isErrJSJ)

                                Dim interColJCL As Collection = girderInterElem.colInterJCL
                                Dim isErrJCL As Boolean = False
                                interJCL = GetInterSolid(interColJCL, st, col3DAllInterId, isErrJCL)

                                Dim interColTXJC As Collection = girderInterElem.colInterTXJC
                                Dim isErrTXJC As Boolean = False
                                interTXJC = GetInterSolid(interColTXJC, st, col3DAllInterId, isErrTXJC)

                                Dim interColSBJC As Collection = girderInterElem.colInterSBJC
                                Dim isErrSBJC As Boolean = False
                                interSBJC = GetInterSolid(interColSBJC, st, col3DAllInterId, isErrSBJC)

                                Dim interColZM As Collection = girderInterElem.colInterZM
                                Dim isErrZM As Boolean = False
                                interZM = GetInterSolid(interColZM, st, col3DAllInterId, isErrZM)

                                Dim interColPole As Collection = girderInterElem.colInterPole
                                Dim isErrPole As Boolean = False
                                interPole = GetInterSolid(interColPole, st, col3DAllInterId, isErrPole)

                                Dim interColHJD As Collection = girderInterElem.colInterHJD
                                Dim isErrHJD As Boolean = False
                                interHJD = GetInterSolidHJD(interColHJD, st, col3DAllInterId, isErrHJD)

                                Dim interColTWall As Collection = girderInterElem.colInterTWall
                                Dim isErrTWall As Boolean = False
                                interTWall = GetInterSolid(interColTWall, st, col3DAllInterId, isErrTWall)

                                '梁与梁
                                Dim interColGirder1 As Collection = girderInterElem.colInterGirder1
                                Dim isErrGirder1 As Boolean = False
                                interGirder1 = GetInterSolid(interColGirder1, st, col3DAllInterId, isErrGirder1)

                                '梁与梁
                                Dim interColGirder2 As Collection = girderInterElem.colInterGirder2
                                Dim isErrGirder2 As Boolean = False
                                interGirder2 = GetInterSolid(interColGirder2, st, col3DAllInterId, isErrGirder2)

                                '梁与板
                                Dim interColBoard As Collection = girderInterElem.colInterBoard
                                Dim isErrBoard As Boolean = False
                                interBoard = GetInterSolid(interColBoard, st, col3DAllInterId, isErrBoard)

                                Dim interColTYTG As Collection = girderInterElem.colInterTYTG
                                Dim isErrTYTG As Boolean = False
                                interTYTG = GetInterSolid(interColTYTG, st, col3DAllInterId, isErrTYTG)
                                Dim interColYX As Collection = girderInterElem.colInterYX
                                Dim isErrYX As Boolean = False
                                interYX = GetInterSolid(interColYX, st, col3DAllInterId, isErrYX)
                                Dim interColYP As Collection = girderInterElem.colInterYP
                                Dim isErrYP As Boolean = False
                                interYP = GetInterSolid(interColYP, st, col3DAllInterId, isErrYP)
                                Dim interColLJY As Collection = girderInterElem.colInterLJY
                                Dim isErrLJY As Boolean = False
                                interLJY = GetInterSolid(interColLJY, st, col3DAllInterId, isErrLJY)
                                '梁与楼梯
                                Dim interColStairs As Collection = girderInterElem.colInterStairs
                                Dim isErrStairs As Boolean = False
                                interStairs = GetInterSolid(interColStairs, st, col3DAllInterId, isErrStairs)
                                '梁与楼梯平台
                                Dim interColStairsLanding As Collection = girderInterElem.colInterStairsLanding
                                Dim isErrStairsLanding As Boolean = False
                                interStairsLanding = GetInterSolid(interColStairsLanding, st, col3DAllInterId, isErrStairsLanding)
                                ' The same all-or-nothing abort as in the mould loop. DtArea may
                                ' already have been changed through ByRef before Nothing is
                                ' returned.
                                If isErrYZZ OrElse isErrYZL OrElse isErrYZQ OrElse isErrYZB OrElse isErrYZYTB OrElse isErrYZKTB OrElse
                                    isErrYZLT OrElse isErrMTJ OrElse isErrDLJC OrElse isErrJSJ OrElse isErrJCL OrElse isErrTXJC OrElse
                                    isErrSBJC OrElse isErrZM OrElse isErrPole OrElse isErrHJD OrElse isErrTWall OrElse isErrGirder1 OrElse
                                    isErrGirder2 OrElse isErrBoard OrElse isErrTYTG OrElse isErrYX OrElse isErrYP OrElse isErrLJY OrElse
                                    isErrStairs OrElse isErrStairsLanding Then
                                    isError = True
                                    Return Nothing
                                End If
                                ' From here on, both loops share these lists.
                                isFirst = False
                            End If

                            ' Each GetNeedSubArea result is multiplied by 1000 * 1000 before it is
                            ' subtracted, so a result of 0.12 removes 120,000 from DtArea.
                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZZ, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZL, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZQ, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZB, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZYTB, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZKTB, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interYZLT, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interMTJ, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interDLJC, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interJSJ, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interJCL, True) * 1000 * 1000


                            DtArea = DtArea - GetNeedSubArea(dtItem, interTXJC, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interSBJC, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interZM, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interPole, True) * 1000 * 1000

                            DtArea = DtArea - GetNeedSubArea(dtItem, interHJD, True) * 1000 * 1000

                            ' TWall is subtracted like every other category; no deduction flag
                            ' applies on this path.
                            DtArea = DtArea - GetNeedSubArea(dtItem, interTWall, True) * 1000 * 1000

                            '梁与梁
                            DtArea = DtArea - GetNeedSubArea(dtItem, interGirder1, True) * 1000 * 1000

                            '梁与梁
                            DtArea = DtArea - GetNeedSubArea(dtItem, interGirder2, True) * 1000 * 1000

                            '梁与板
                            DtArea = DtArea - GetNeedSubArea(dtItem, interBoard, True) * 1000 * 1000

                            ' Every category, including both girder lists, is subtracted from the
                            ' same DtArea, with no per-category split.
                            DtArea = DtArea - GetNeedSubArea(dtItem, interTYTG, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtItem, interYX, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtItem, interYP, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtItem, interLJY, True) * 1000 * 1000
                            '梁与楼梯
                            DtArea = DtArea - GetNeedSubArea(dtItem, interStairs, True) * 1000 * 1000
                            '梁与楼梯平台
                            DtArea = DtArea - GetNeedSubArea(dtItem, interStairsLanding, True) * 1000 * 1000
                        End If
                    End If
                Next
            End If
        End If

        ' Reached only when no step failed. The ids of elements met by the solid go to
        ' AddErrorInfo together with calcItem, which is the only use of calcItem in this method.
        Call AddErrorInfo(curEle, col3DAllInterId, calcItem)
        ' Returns the category sums. DtArea and col3DCheckId carry the other results back through
        ' ByRef.
        Return girderModuleInfo
    End Function


#End Region
End Class
