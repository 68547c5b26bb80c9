' Measures how much of a wall's surface each kind of neighbouring element covers and returns the
' sums in a TWallModuleInfo. It first splits the wall solid against every element group held in
' the TWallInterElem, which gives per-group lists of intersection and difference solids. Each
' planar face in colFace, and each face in colDtFace when isAddEnd is set, is flattened into area
' graphics in its own local axes. Those graphics are matched against the lists under a numeric
' priority, and the pieces left after overlap resolution are booked to the matching total.
' Cylindrical faces instead take covered areas from GetNeedSubArea, using intersection lists built
' once and shared by both face loops. Errors from every helper go into one collection that is
' reported at the end.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports ElevationLib
Imports CADLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "生成内门窗数据"

#Region "三期新增"

    ''' <summary>
    '''    获取面积86面（无面积化）
    ''' </summary>
    ''' <param name="curSolid">Solid实体</param>
    ''' <param name="isDedParallel1">是否抹梁</param>
    ''' <param name="isDedParallel2">是否抹梁</param>
    ''' <param name="isDedParallel3">是否抹梁</param>
    ''' <param name="isDedUnparallel">是否抹梁</param>
    ''' <param name="colFace">面集合</param>
    ''' <param name="isAddEnd">是否加头</param>
    ''' <param name="colDtFace">抹头面集合</param>
    ''' <param name="isDedWallEndGirder">是否抹墙头梁</param>
    ''' <param name="twallInterElem">墙内数据</param>
    ''' <param name="col3DCheckId">碰到的图元ID记录集合</param>
    ''' <param name="calcItem">计算项</param>
    ''' <returns>墙族信息</returns>
    Private Function GetTQIntersectArea1(curSolid As Solid, isDedParallel1 As Boolean,
                                         isDedParallel2 As Boolean, isDedParallel3 As Boolean,
                                         isDedUnparallel As Boolean, colFace As List(Of Face),
                                         isAddEnd As Boolean, colDtFace As List(Of Face), isDedWallEndGirder As Boolean,
                                         twallInterElem As TWallInterElem, ByRef col3DCheckId As Collection,
                                         calcItem As String) As TWallModuleInfo
        ' Every total in twallInfo is raised only with +=, so each face, each piece and each
        ' cylindrical measurement adds to running sums. Nothing in this method resets a total
        ' between faces, which means the result covers colFace and, when isAddEnd is set,
        ' colDtFace together.
        Dim twallInfo As New TWallModuleInfo
        '处理实体
        Dim iPSolid = curSolid
        '存放错误信息
        Dim colError As New Collection '(string,int)
        Dim colInter As New Collection '(SolidInfo,int)

        '与YZZ、YZL、YB、YTB洞口减去的实体
        Dim listInterYZZ As New List(Of SolidInfo)
        ' The YZZ lists are created at declaration, while every other group's lists are created
        ' just before that group's split call below. In both cases each list is new and empty when
        ' its helper receives it.
        Dim listDifYZZ As New List(Of SolidInfo)
        ' The listCylInter* lists are placeholders until the first cylindrical face is met. At
        ' that point each one is replaced by the list GetInterSolid returns, and the replacement
        ' is reused for every later cylindrical face in either loop.
        Dim listCylInterYZZ As New List(Of SolidInfo)
        Dim listInterYZL As List(Of SolidInfo)
        Dim listDifYZL As List(Of SolidInfo)
        Dim listCylInterYZL As List(Of SolidInfo)
        ' YZL, YZQ, YZB, YZYTB, YZKTB and YZLT follow the same three-list pattern as YZZ. In the
        ' face loops all seven of these groups share priority 1, and the total for a piece is
        ' chosen later from the element's component code, not from which list matched.
        Dim listInterYZQ As List(Of SolidInfo)
        Dim listDifYZQ As List(Of SolidInfo)
        Dim listCylInterYZQ As List(Of SolidInfo)
        Dim listInterYZB As List(Of SolidInfo)
        Dim listDifYZB As List(Of SolidInfo)
        Dim listCylInterYZB As List(Of SolidInfo)
        Dim listInterYZYTB As List(Of SolidInfo)
        Dim listDifYZYTB As List(Of SolidInfo)
        Dim listCylInterYZYTB As List(Of SolidInfo)
        Dim listInterYZKTB As List(Of SolidInfo)
        Dim listDifYZKTB As List(Of SolidInfo)
        Dim listCylInterYZKTB As List(Of SolidInfo)
        Dim listInterYZLT As List(Of SolidInfo)
        Dim listDifYZLT As List(Of SolidInfo)
        Dim listCylInterYZLT As List(Of SolidInfo)
        Dim listInterZD As List(Of SolidInfo)
        Dim listDifZD As List(Of SolidInfo)
        Dim listCylInterZD As List(Of SolidInfo)
        Dim listInterMTJ As List(Of SolidInfo)
        Dim listDifMTJ As List(Of SolidInfo)
        Dim listCylInterMTJ As List(Of SolidInfo)
        Dim listInterJSJ As List(Of SolidInfo)
        Dim listDifJSJ As List(Of SolidInfo)
        Dim listCylInterJSJ As List(Of SolidInfo)
        Dim listInterJCL As List(Of SolidInfo)
        Dim listDifJCL As List(Of SolidInfo)
        Dim listCylInterJCL As List(Of SolidInfo)
        Dim listInterTXJC As List(Of SolidInfo)
        Dim listDifTXJC As List(Of SolidInfo)
        Dim listCylInterTXJC As List(Of SolidInfo)
        Dim listInterDLJC As List(Of SolidInfo)
        Dim listDifDLJC As List(Of SolidInfo)
        Dim listCylInterDLJC As List(Of SolidInfo)
        Dim listInterSBJC As List(Of SolidInfo)
        Dim listDifSBJC As List(Of SolidInfo)
        Dim listCylInterSBJC As List(Of SolidInfo)
        Dim listInterZM As List(Of SolidInfo)
        Dim listDifZM As List(Of SolidInfo)
        Dim listCylInterZM As List(Of SolidInfo)
        Dim listInterPole As List(Of SolidInfo)
        Dim listDifPole As List(Of SolidInfo)
        Dim listCylInterPole As List(Of SolidInfo)

        ' The RFQ pole lists are filled from twallInterElem.listInterRFQPole and feed priority 11
        ' and InterRFQPoleModule, separate from the ordinary pole group at priority 10.
        Dim listInterPoleRFQ As List(Of SolidInfo)
        Dim listDifPoleRFQ As List(Of SolidInfo)
        Dim listCylInterPoleRFQ As List(Of SolidInfo)

        Dim listInterHJD As List(Of SolidInfo)
        Dim listDifHJD As List(Of SolidInfo)
        Dim listCylInterHJD As List(Of SolidInfo)
        ' Wall1 and Wall2 are split by different helpers but are both booked under priority 13
        ' into the single interTWallModule total.
        Dim listInterWall1 As List(Of SolidInfo)
        Dim listDifWall1 As List(Of SolidInfo)
        Dim listCylInterWall1 As List(Of SolidInfo)

        Dim listInterWall2 As List(Of SolidInfo)
        Dim listDifWall2 As List(Of SolidInfo)
        Dim listCylInterWall2 As List(Of SolidInfo)
        ' The ordinary girder lists serve only the wall faces in colFace. End faces use the
        ' separate listGirderEnd and listGirderRFQEnd family declared below.
        Dim listInterGirder As List(Of SolidInfo)
        Dim listDifGirder As List(Of SolidInfo)
        Dim listCylInterGirder As List(Of SolidInfo)

        Dim listInterGirderRFQ As List(Of SolidInfo)
        Dim listDifGirderRFQ As List(Of SolidInfo)
        Dim listCylInterGirderRFQ As List(Of SolidInfo)

        ' The six girder end lists are filled only when isDedWallEndGirder is set; otherwise they
        ' stay empty, and the end-face calls that would read them are skipped as well.
        Dim listGirderEnd As List(Of SolidInfo)
        Dim listDifGirderEnd As List(Of SolidInfo)
        Dim listCylGirderEnd As List(Of SolidInfo)
        Dim listGirderRFQEnd As List(Of SolidInfo)
        Dim listDifGirderRFQEnd As List(Of SolidInfo)
        Dim listCylGirderRFQEnd As List(Of SolidInfo)

        ' Board, stairs landing, stairs, MCD, YX, LJY and LB take priorities 16 to 22 in the face
        ' loops, in the order board, MCD, stairs, stairs landing, YX, LJY, LB rather than this
        ' declaration order.
        Dim listInterBoard As List(Of SolidInfo)
        Dim listDifBoard As List(Of SolidInfo)
        Dim listCylInterBoard As List(Of SolidInfo)
        Dim listInterStairsLanding As List(Of SolidInfo)
        Dim listDifStairsLanding As List(Of SolidInfo)
        Dim listCylInterStairsLanding As List(Of SolidInfo)
        Dim listInterStairs As List(Of SolidInfo)
        Dim listDifStairs As List(Of SolidInfo)
        Dim listCylInterStairs As List(Of SolidInfo)
        Dim listInterMCD As List(Of SolidInfo)
        Dim listDifMCD As List(Of SolidInfo)
        Dim listCylInterMCD As List(Of SolidInfo)
        Dim listInterYX As List(Of SolidInfo)
        Dim listDifYX As List(Of SolidInfo)
        Dim listCylInterYX As List(Of SolidInfo)
        Dim listInterLJY As List(Of SolidInfo)
        Dim listDifLJY As List(Of SolidInfo)
        Dim listCylInterLJY As List(Of SolidInfo)
        Dim listInterLB As List(Of SolidInfo)
        Dim listDifLB As List(Of SolidInfo)
        Dim listCylInterLB As List(Of SolidInfo)

        ' Each split call takes the wall solid and one element group from twallInterElem and fills
        ' that group's intersection and difference lists. Errors are gathered in the shared
        ' colError, so every group is still visited and the errors are reported together at the
        ' end. False is passed as the last argument to each split helper here.
        GetInterAndDiffSolidYZZ(iPSolid, twallInterElem.colInterYZZ, listInterYZZ, listDifYZZ, colError, False)

        listInterYZL = New List(Of SolidInfo)
        listDifYZL = New List(Of SolidInfo)
        listCylInterYZL = New List(Of SolidInfo)
        ' YZL, YZQ, YZB, YZYTB and YZKTB each have a dedicated helper with the same argument shape
        ' as the YZZ one, and each is fed its own col* group from twallInterElem.
        GetInterAndDiffSolidYZL(iPSolid, twallInterElem.colInterYZL, listInterYZL, listDifYZL, colError, False)

        listInterYZQ = New List(Of SolidInfo)
        listDifYZQ = New List(Of SolidInfo)
        listCylInterYZQ = New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(iPSolid, twallInterElem.colInterYZQ, listInterYZQ, listDifYZQ, colError, False)

        listInterYZB = New List(Of SolidInfo)
        listDifYZB = New List(Of SolidInfo)
        listCylInterYZB = New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(iPSolid, twallInterElem.colInterYZB, listInterYZB, listDifYZB, colError, False)

        listInterYZYTB = New List(Of SolidInfo)
        listDifYZYTB = New List(Of SolidInfo)
        listCylInterYZYTB = New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(iPSolid, twallInterElem.colInterYZYTB, listInterYZYTB, listDifYZYTB, colError, False)

        listInterYZKTB = New List(Of SolidInfo)
        listDifYZKTB = New List(Of SolidInfo)
        listCylInterYZKTB = New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(iPSolid, twallInterElem.colInterYZKTB, listInterYZKTB, listDifYZKTB, colError, False)

        listInterYZLT = New List(Of SolidInfo)
        listDifYZLT = New List(Of SolidInfo)
        listCylInterYZLT = New List(Of SolidInfo)
        ' YZLT uses the generic GetInterAndDiffSolid instead of a dedicated YZ helper, although in
        ' the face loops it is still matched under priority 1 with the other YZ groups.
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterYZLT, listInterYZLT, listDifYZLT, colError, False)

        listInterZD = New List(Of SolidInfo)
        listDifZD = New List(Of SolidInfo)
        listCylInterZD = New List(Of SolidInfo)
        ' ZD, MTJ, JSJ, JCL, TXJC, DLJC, SBJC, ZM and both pole groups go through this
        ' GetInterSolid overload, which takes the solid first and fills the two lists. The
        ' overload used in the cylindrical branch takes the group first and returns a single list.
        GetInterSolid(iPSolid, twallInterElem.colInterZD, listInterZD, listDifZD, colError, False)

        listInterMTJ = New List(Of SolidInfo)
        listDifMTJ = New List(Of SolidInfo)
        listCylInterMTJ = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterMTJ, listInterMTJ, listDifMTJ, colError, False)

        listInterJSJ = New List(Of SolidInfo)
        listDifJSJ = New List(Of SolidInfo)
        listCylInterJSJ = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterJSJ, listInterJSJ, listDifJSJ, colError, False)

        listInterJCL = New List(Of SolidInfo)
        listDifJCL = New List(Of SolidInfo)
        listCylInterJCL = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterJCL, listInterJCL, listDifJCL, colError, False)

        listInterTXJC = New List(Of SolidInfo)
        listDifTXJC = New List(Of SolidInfo)
        listCylInterTXJC = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterTXJC, listInterTXJC, listDifTXJC, colError, False)

        listInterDLJC = New List(Of SolidInfo)
        listDifDLJC = New List(Of SolidInfo)
        listCylInterDLJC = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterDLJC, listInterDLJC, listDifDLJC, colError, False)

        listInterSBJC = New List(Of SolidInfo)
        listDifSBJC = New List(Of SolidInfo)
        listCylInterSBJC = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterSBJC, listInterSBJC, listDifSBJC, colError, False)

        listInterZM = New List(Of SolidInfo)
        listDifZM = New List(Of SolidInfo)
        listCylInterZM = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterZM, listInterZM, listDifZM, colError, False)

        listInterPole = New List(Of SolidInfo)
        listDifPole = New List(Of SolidInfo)
        listCylInterPole = New List(Of SolidInfo)
        GetInterSolid(iPSolid, twallInterElem.colInterPole, listInterPole, listDifPole, colError, False)

        listInterPoleRFQ = New List(Of SolidInfo)
        listDifPoleRFQ = New List(Of SolidInfo)
        listCylInterPoleRFQ = New List(Of SolidInfo)
        ' The RFQ pole group is read from listInterRFQPole, a list member rather than a col*
        ' collection like the other groups.
        GetInterSolid(iPSolid, twallInterElem.listInterRFQPole, listInterPoleRFQ, listDifPoleRFQ, colError, False)

        listInterHJD = New List(Of SolidInfo)
        listDifHJD = New List(Of SolidInfo)
        listCylInterHJD = New List(Of SolidInfo)
        ' HJD has its own helper, GetInterSolidHJD, here and again in the cylindrical branch.
        GetInterSolidHJD(iPSolid, twallInterElem.colInterHJD, listInterHJD, listDifHJD, colError, False)

        listInterWall1 = New List(Of SolidInfo)
        listDifWall1 = New List(Of SolidInfo)
        listCylInterWall1 = New List(Of SolidInfo)
        ' Wall1 is split with GetWallInterSolid, Wall2 with GetInterAndDiffSolid. Their results
        ' differ in how the face loops use them: Wall1 passes both lists to the matching call,
        ' while Wall2 passes only its difference list.
        GetWallInterSolid(iPSolid, twallInterElem.colInterTWall1, listInterWall1, listDifWall1, colError, False)

        listInterWall2 = New List(Of SolidInfo)
        listDifWall2 = New List(Of SolidInfo)
        listCylInterWall2 = New List(Of SolidInfo)
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterTWall2, listInterWall2, listDifWall2, colError, False)

        listInterGirder = New List(Of SolidInfo)
        listDifGirder = New List(Of SolidInfo)
        listCylInterGirder = New List(Of SolidInfo)
        ' GetInterAndDiffSolid1 receives the four isDed flags, so what lands in listInterGirder
        ' and listDifGirder depends on them. The wall-face loop books listDifGirder under priority
        ' 14 whatever isDedWallEndGirder is.
        GetInterAndDiffSolid1(iPSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, twallInterElem.colInterGirder, listInterGirder, listDifGirder, colError, False)

        listInterGirderRFQ = New List(Of SolidInfo)
        listDifGirderRFQ = New List(Of SolidInfo)
        listCylInterGirderRFQ = New List(Of SolidInfo)
        ' The RFQ girder group comes from twallInterElem.listInterRFQGirder and goes through
        ' GetInterAndDiffSolid2 with the same four flags; its difference list is booked under
        ' priority 15 on wall faces.
        GetInterAndDiffSolid2(iPSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, twallInterElem.listInterRFQGirder, listInterGirderRFQ, listDifGirderRFQ, colError, False)

        listGirderEnd = New List(Of SolidInfo)
        listDifGirderEnd = New List(Of SolidInfo)
        listCylGirderEnd = New List(Of SolidInfo)
        listGirderRFQEnd = New List(Of SolidInfo)
        listDifGirderRFQEnd = New List(Of SolidInfo)
        listCylGirderRFQEnd = New List(Of SolidInfo)

        ' When isDedWallEndGirder is set, both girder groups are split a second time with the
        ' plain GetInterAndDiffSolid, which takes none of the four isDed flags. These results are
        ' read only by the end-face loop, so wall faces and end faces can see different girder
        ' solids.
        If isDedWallEndGirder Then
            GetInterAndDiffSolid(iPSolid, twallInterElem.colInterGirder, listGirderEnd, listDifGirderEnd, colError, False)
            GetInterAndDiffSolid(iPSolid, twallInterElem.listInterRFQGirder, listGirderRFQEnd, listDifGirderRFQEnd, colError, False)
        End If

        listInterBoard = New List(Of SolidInfo)
        listDifBoard = New List(Of SolidInfo)
        listCylInterBoard = New List(Of SolidInfo)
        ' Board is split with the generic helper. Both of its lists are passed to the matching
        ' call on wall faces and end faces.
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterBoard, listInterBoard, listDifBoard, colError, False)

        listInterStairsLanding = New List(Of SolidInfo)
        listDifStairsLanding = New List(Of SolidInfo)
        listCylInterStairsLanding = New List(Of SolidInfo)
        ' Stairs landing and stairs both use the generic helper, but only their difference lists
        ' are used later, under priorities 19 and 18.
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterStairsLanding, listInterStairsLanding, listDifStairsLanding, colError, False)

        listInterStairs = New List(Of SolidInfo)
        listDifStairs = New List(Of SolidInfo)
        listCylInterStairs = New List(Of SolidInfo)
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterStairs, listInterStairs, listDifStairs, colError, False)

        listInterMCD = New List(Of SolidInfo)
        listDifMCD = New List(Of SolidInfo)
        listCylInterMCD = New List(Of SolidInfo)
        ' MCD has its own helper. On wall faces only listInterMCD is passed to the matching call,
        ' while end faces pass both listDifMCD and listInterMCD.
        GetInterAndDiffSolidMCD(iPSolid, twallInterElem.colInterMCD, listInterMCD, listDifMCD, colError, False)

        listInterYX = New List(Of SolidInfo)
        listDifYX = New List(Of SolidInfo)
        listCylInterYX = New List(Of SolidInfo)
        ' YX, LJY and LB share the generic helper. On wall faces each passes only its difference
        ' list; on end faces LB passes both lists.
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterYX, listInterYX, listDifYX, colError, False)

        listInterLJY = New List(Of SolidInfo)
        listDifLJY = New List(Of SolidInfo)
        listCylInterLJY = New List(Of SolidInfo)
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterLJY, listInterLJY, listDifLJY, colError, False)

        listInterLB = New List(Of SolidInfo)
        listDifLB = New List(Of SolidInfo)
        listCylInterLB = New List(Of SolidInfo)
        GetInterAndDiffSolid(iPSolid, twallInterElem.colInterLB, listInterLB, listDifLB, colError, False)

        ' pl1, pl2, pOri, pVex, pVey and xyzRef are handed to GetRelativeCoordinate for each
        ' planar face, and whatever they then hold is copied into the single axisInfo. axisInfo
        ' therefore describes the face just measured and is overwritten by the next one in either
        ' loop.
        Dim pl1 As Autodesk.Revit.DB.Line = Nothing
        Dim pl2 As Autodesk.Revit.DB.Line = Nothing
        Dim pOri As Autodesk.Revit.DB.XYZ = Nothing
        Dim pVex As Autodesk.Revit.DB.XYZ = Nothing
        Dim pVey As Autodesk.Revit.DB.XYZ = Nothing
        ' xRef and yRef are not changed anywhere in this method, so axisInfo.xRef and
        ' axisInfo.yRef are set to 0 for every face.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' xyzRef starts from RevitLib.XYZString.ZeroXYZ and is passed by position to
        ' GetRelativeCoordinate before being stored in axisInfo.xyzRef.
        Dim xyzRef As String = RevitLib.XYZString.ZeroXYZ
        ' axisInfo is created once and reused for every planar face of both loops, not created per
        ' face.
        Dim axisInfo As New MTJClass.AxisInformation
        ' This flag guards the one-time build of the cylinder intersection lists. It starts True,
        ' is cleared by the first cylindrical face in either loop, and is never set back. A wall
        ' with cylindrical faces in both colFace and colDtFace therefore builds the lists only
        ' once.
        Dim isHaveIntersectSolid As Boolean = True
        '处理墙面
        For Each curFace As Face In colFace
            '如果是平面
            If TypeOf curFace Is PlanarFace Then
                ' A face counts as horizontal when the Z part of its normal lies within PRECISION
                ' of +1 or -1. For a planar face the normal is the same at every point, so
                ' sampling at UV (0.5, 0.5) is enough. A face with normal (0, 0, -1) gives |-1 +
                ' 1| = 0, which is below PRECISION. A face with normal (1, 0, 0) gives 1 for both
                ' tests, so it is not horizontal.
                Dim isNormalZ As Boolean = False
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isNormalZ = True
                End If
                ' A planar face for which GetRelativeCoordinate returns False is skipped entirely
                ' and adds nothing to any total.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, pl1, pl2, pOri, pVex, pVey, xyzRef) Then
                    axisInfo.axisX = pl1
                    axisInfo.axisY = pl2
                    axisInfo.originPt = pOri
                    axisInfo.vectorX = pVex
                    axisInfo.vectorY = pVey
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    '将面转换为面积化图形 可能带孔
                    Dim areaGraphySet() As GraphicsWithHole = Nothing
                    ' Horizontal faces use the overload without axisInfo, while every other planar
                    ' face is flattened in the local axes just stored in axisInfo. The same
                    ' isNormalZ is then passed to every GetAreaGraphyParam call for the pieces of
                    ' this face.
                    If isNormalZ Then
                        CalcTransform.TransformFaceToAreaGraphy(curFace, areaGraphySet)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, areaGraphySet)
                    End If
                    ' A face may yield several GraphicsWithHole pieces, or none if areaGraphySet
                    ' stays Nothing. Each piece is matched and resolved on its own with its own
                    ' candidate list.
                    If Not areaGraphySet Is Nothing Then
                        For Each basicGraphy As GraphicsWithHole In areaGraphySet
                            ' colTxt starts as Nothing for every piece and is filled by the
                            ' matching calls below, each tagged with a priority. Priority 1 covers
                            ' all seven YZ-type groups, 2 to 12 the single groups, 13 both wall
                            ' groups, 14 and 15 the two girder groups, and 16 to 22 board, MCD,
                            ' stairs, stairs landing, YX, LJY and LB. Calls with a difference and
                            ' an intersection list use one overload; calls with a single list use
                            ' another.
                            Dim colTxt As List(Of BasicOverObjClass1) = Nothing
                            '计算墙与YZZ相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZZ, listInterYZZ, axisInfo, 1, colTxt)
                            '计算墙与YZL相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZL, listInterYZL, axisInfo, 1, colTxt)
                            '计算墙与YZQ相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZQ, listInterYZQ, axisInfo, 1, colTxt)
                            '计算墙与YB相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZB, listInterYZB, axisInfo, 1, colTxt)
                            '计算墙与YTB相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZYTB, listInterYZYTB, axisInfo, 1, colTxt)
                            '计算墙与KTB相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZKTB, listInterYZKTB, axisInfo, 1, colTxt)

                            '计算墙与YZLT相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZLT, listInterYZLT, axisInfo, 1, colTxt)

                            '计算墙与MTJ相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifMTJ, listInterMTJ, axisInfo, 2, colTxt)

                            '计算墙与DLJC相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifDLJC, listInterDLJC, axisInfo, 3, colTxt)

                            '计算墙与ZD相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifZD, listInterZD, axisInfo, 4, colTxt)

                            '计算墙与JSJ相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifJSJ, listInterJSJ, axisInfo, 5, colTxt)

                            '计算墙与JCL相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifJCL, listInterJCL, axisInfo, 6, colTxt)

                            '计算墙与TXJC相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifTXJC, listInterTXJC, axisInfo, 7, colTxt)
                            '计算墙与SBJC相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifSBJC, listInterSBJC, axisInfo, 8, colTxt)
                            '计算墙与ZM相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifZM, listInterZM, axisInfo, 9, colTxt)


                            '计算墙与柱子相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifPole, listInterPole, axisInfo, 10, colTxt)

                            '计算墙与入墙孔相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifPoleRFQ, listInterPoleRFQ, axisInfo, 11, colTxt)

                            '计算墙与HJD相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifHJD, listInterHJD, axisInfo, 12, colTxt)

                            '计算墙与相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifWall1, listInterWall1, axisInfo, 13, colTxt)

                            '计算墙与墙相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifWall2, axisInfo, 13, colTxt)

                            '计算墙与梁相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifGirder, axisInfo, 14, colTxt)

                            '计算墙与梁相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifGirderRFQ, axisInfo, 15, colTxt)

                            '计算墙与板相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifBoard, listInterBoard, axisInfo, 16, colTxt)

                            '计算墙与墙孔洞相交的面积化图形
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listInterMCD, axisInfo, 17, colTxt)

                            '计算墙与楼梯相交面积化面
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifStairs, axisInfo, 18, colTxt)

                            '计算墙与楼梯平台相交面积化面
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifStairsLanding, axisInfo, 19, colTxt)

                            '计算墙与YX相交面积化面
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifYX, axisInfo, 20, colTxt)

                            '计算墙与LJY相交面积化面
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifLJY, axisInfo, 21, colTxt)

                            '计算墙与LB相交面积化面
                            GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifLB, axisInfo, 22, colTxt)

                            '取最小值
                            If Not colTxt Is Nothing AndAlso colTxt.Count <> 0 Then
                                ' realTxt stands for the whole piece basicGraphy. Its priority 0
                                ' lies below every candidate priority used here, 1 to 22, and
                                ' GetModuleOverObj resolves the collected candidates against it.
                                Dim realTxt As New BasicOverObjClass1
                                realTxt.priority = 0    '其实是算最小值
                                realTxt.obj = basicGraphy
                                '从文字集合中找最小的面 准备新建
                                Dim colTxt2 As List(Of BasicOverObjClass) = Nothing
                                ' colTxt2 starts as Nothing. If it comes back Nothing or empty,
                                ' nothing from this piece is booked and no id is recorded.
                                GetModuleOverObj(realTxt, colTxt, colTxt2)


                                ' colTxt2.Count is used directly as the condition, so any count
                                ' other than zero reads as True.
                                If Not colTxt2 Is Nothing AndAlso colTxt2.Count Then
                                    For Each t As BasicOverObjClass In colTxt2
                                        ' CalcArea is divided by 1000 twice, that is by 1,000,000.
                                        ' A piece whose CalcArea is 3,600,000 adds 3.6 to its
                                        ' total.
                                        Dim area = t.obj.CalcArea / 1000.0 / 1000.0
                                        ' Each surviving piece adds its area to one total chosen
                                        ' by its priority. A priority outside 1 to 22 matches no
                                        ' Case and adds nothing, but its id is still recorded
                                        ' below.
                                        Select Case t.priority
                                            '如果是墙与YZZ相交
                                            Case 1
                                                ' Priority 1 is shared by seven groups, so the
                                                ' target total is picked from the element itself.
                                                ' The element with id t.id is fetched from
                                                ' PubModule.m_doc, and the code
                                                ' GetComponentClassName returns for "6004" is
                                                ' compared against fixed codes. Two codes share
                                                ' interYZQModule, one code feeds interYZNEQModule,
                                                ' which has no split list of its own, and a code
                                                ' matching no branch books the area nowhere.
                                                Dim ei As Element = PubModule.m_doc.GetElement(New ElementId(t.id))
                                                Dim comCode As String = MemoryProperDataClass.GetComponentClassName(ei, PubModule.m_doc, "6004")
                                                If comCode = "600401" Then
                                                    twallInfo.interYZZModule += area
                                                ElseIf comCode = "600402" Then
                                                    twallInfo.interYZLModule += area
                                                ElseIf comCode = "600403" OrElse comCode = "600404" Then
                                                    twallInfo.interYZQModule += area
                                                ElseIf comCode = "600405" Then
                                                    twallInfo.interYZNEQModule += area
                                                ElseIf comCode = "600301" Then
                                                    twallInfo.interYZBModule += area
                                                ElseIf comCode = "600302" Then
                                                    twallInfo.interYZYTBModule += area
                                                ElseIf comCode = "600303" Then
                                                    twallInfo.interYZKTBModule += area
                                                ElseIf comCode = "600406" Then
                                                    twallInfo.interYZLTModule += area
                                                End If
                                                '如果是墙与MTJ相交
                                            Case 2
                                                ' Priorities 2 to 12 each map to exactly one total,
                                                ' in the same order as the priority numbers given to
                                                ' the matching calls above.
                                                twallInfo.interMTJModule += area
                                                '如果是墙与DLJC相交
                                            Case 3
                                                twallInfo.interDLJCModule += area
                                                '如果是墙与ZD相交
                                            Case 4
                                                twallInfo.interZDModule += area
                                            Case 5
                                                twallInfo.interJSJModule += area
                                            Case 6
                                                twallInfo.interJCLModule += area
                                            Case 7
                                                twallInfo.interTXJCModule += area
                                            Case 8
                                                twallInfo.interSBJCModule += area
                                            Case 9
                                                twallInfo.interZMModule += area
                                            Case 10
                                                twallInfo.interPoleModule += area
                                            Case 11
                                                twallInfo.InterRFQPoleModule += area
                                            Case 12
                                                twallInfo.interHJDModule += area
                                            Case 13
                                                ' Priority 13 is used by both Wall1 and Wall2, so
                                                ' every wall overlap on a planar face ends up in the
                                                ' one interTWallModule total.
                                                twallInfo.interTWallModule += area
                                            Case 14
                                                ' On wall faces, girder overlaps under 14 and 15 are
                                                ' booked whatever isDedWallEndGirder is. The flags
                                                ' act on wall faces only through how
                                                ' GetInterAndDiffSolid1 and GetInterAndDiffSolid2
                                                ' built the lists.
                                                twallInfo.interGirderModule += area
                                            Case 15
                                                twallInfo.InterRFQGirderModule += area
                                            Case 16
                                                ' Priorities 16 to 22 map one to one onto board,
                                                ' MCD, stairs, stairs landing, YX, LJY and LB
                                                ' totals.
                                                twallInfo.interBoardModule += area
                                            Case 17
                                                twallInfo.interMCDModule += area
                                            Case 18
                                                twallInfo.interStairsModule += area
                                            Case 19
                                                twallInfo.interStairsLandingModule += area
                                            Case 20
                                                twallInfo.interYXModule += area
                                            Case 21
                                                twallInfo.interLJYModule += area
                                            Case 22
                                                twallInfo.interLBModule += area
                                        End Select
                                        ' col3DCheckId is a VB Collection keyed by the id string,
                                        ' and adding a key that is already present raises an
                                        ' error. The Contains check lets an element that covers
                                        ' several pieces or faces be recorded once, with the id as
                                        ' item. The caller's collection thus gains every element
                                        ' id that received area in a planar face.
                                        If Not col3DCheckId.Contains(t.id.ToString) Then
                                            col3DCheckId.Add(t.id, t.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf curFace Is CylindricalFace Then
                '这里只考虑墙圆洞
                If isHaveIntersectSolid Then
                    ' The cylinder lists come from the GetInterSolid overload that takes the group
                    ' first and returns a list. They depend only on the whole wall solid and the
                    ' groups, not on the current face, which is why one build can serve every
                    ' cylindrical face afterwards.
                    listCylInterYZZ = GetInterSolid(twallInterElem.colInterYZZ, iPSolid, colError, False)

                    listCylInterYZL = GetInterSolid(twallInterElem.colInterYZL, iPSolid, colError, False)

                    listCylInterYZQ = GetInterSolid(twallInterElem.colInterYZQ, iPSolid, colError, False)

                    listCylInterYZB = GetInterSolid(twallInterElem.colInterYZB, iPSolid, colError, False)

                    listCylInterYZYTB = GetInterSolid(twallInterElem.colInterYZYTB, iPSolid, colError, False)

                    listCylInterYZKTB = GetInterSolid(twallInterElem.colInterYZKTB, iPSolid, colError, False)

                    listCylInterYZLT = GetInterSolid(twallInterElem.colInterYZLT, iPSolid, colError, False)

                    listCylInterMTJ = GetInterSolid(twallInterElem.colInterMTJ, iPSolid, colError, False)

                    listCylInterJSJ = GetInterSolid(twallInterElem.colInterJSJ, iPSolid, colError, False)

                    listCylInterJCL = GetInterSolid(twallInterElem.colInterJCL, iPSolid, colError, False)

                    listCylInterDLJC = GetInterSolid(twallInterElem.colInterDLJC, iPSolid, colError, False)

                    listCylInterTXJC = GetInterSolid(twallInterElem.colInterTXJC, iPSolid, colError, False)

                    listCylInterSBJC = GetInterSolid(twallInterElem.colInterSBJC, iPSolid, colError, False)

                    listCylInterZD = GetInterSolid(twallInterElem.colInterZD, iPSolid, colError, False)

                    listCylInterZM = GetInterSolid(twallInterElem.colInterZM, iPSolid, colError, False)

                    listCylInterPole = GetInterSolid(twallInterElem.colInterPole, iPSolid, colError, False)

                    listCylInterPoleRFQ = GetInterSolid(twallInterElem.listInterRFQPole, iPSolid, colError, False)

                    ' HJD again goes through its own helper, GetInterSolidHJD, in its returning
                    ' form.
                    listCylInterHJD = GetInterSolidHJD(twallInterElem.colInterHJD, iPSolid, colError, False)

                    ' Both wall groups get their own cylinder list here, and both are later added
                    ' to interTWallModule.
                    listCylInterWall1 = GetInterSolid(twallInterElem.colInterTWall1, iPSolid, colError, False)
                    listCylInterWall2 = GetInterSolid(twallInterElem.colInterTWall2, iPSolid, colError, False)

                    ' The full girder groups are used here, not the end lists, and the four isDed
                    ' flags play no part in this branch.
                    listCylInterGirder = GetInterSolid(twallInterElem.colInterGirder, iPSolid, colError, False)

                    listCylInterGirderRFQ = GetInterSolid(twallInterElem.listInterRFQGirder, iPSolid, colError, False)

                    listCylInterBoard = GetInterSolid(twallInterElem.colInterBoard, iPSolid, colError, False)

                    listCylInterMCD = GetInterSolid(twallInterElem.colInterMCD, iPSolid, colError, False)

                    listCylInterStairs = GetInterSolid(twallInterElem.colInterStairs, iPSolid, colError, False)

                    listCylInterStairsLanding = GetInterSolid(twallInterElem.colInterStairsLanding, iPSolid, colError, False)

                    listCylInterYX = GetInterSolid(twallInterElem.colInterYX, iPSolid, colError, False)

                    listCylInterLJY = GetInterSolid(twallInterElem.colInterLJY, iPSolid, colError, False)

                    listCylInterLB = GetInterSolid(twallInterElem.colInterLB, iPSolid, colError, False)

                    ' Clearing the flag means later cylindrical faces, including those in
                    ' colDtFace, reuse these lists without rebuilding them.
                    isHaveIntersectSolid = False
                End If
                ' Each cylindrical face asks GetNeedSubArea how much of it each group covers and
                ' adds the result straight to that group's total. There is no priority resolution
                ' here: each group is measured on its own, the YZ groups go to their own totals by
                ' list rather than by component code, and no ids are added to col3DCheckId.
                twallInfo.interYZZModule += GetNeedSubArea(curFace, listCylInterYZZ, True)
                twallInfo.interYZLModule += GetNeedSubArea(curFace, listCylInterYZL, True)
                twallInfo.interYZQModule += GetNeedSubArea(curFace, listCylInterYZQ, True)
                twallInfo.interYZBModule += GetNeedSubArea(curFace, listCylInterYZB, True)
                twallInfo.interYZYTBModule += GetNeedSubArea(curFace, listCylInterYZYTB, True)
                twallInfo.interYZKTBModule += GetNeedSubArea(curFace, listCylInterYZKTB, True)
                twallInfo.interYZLTModule += GetNeedSubArea(curFace, listCylInterYZLT, True)

                twallInfo.interZDModule += GetNeedSubArea(curFace, listCylInterZD, True)

                twallInfo.interMTJModule += GetNeedSubArea(curFace, listCylInterMTJ, True)

                twallInfo.interJSJModule += GetNeedSubArea(curFace, listCylInterJSJ, True)
                twallInfo.interJCLModule += GetNeedSubArea(curFace, listCylInterJCL, True)
                twallInfo.interDLJCModule += GetNeedSubArea(curFace, listCylInterDLJC, True)
                twallInfo.interTXJCModule += GetNeedSubArea(curFace, listCylInterTXJC, True)
                twallInfo.interSBJCModule += GetNeedSubArea(curFace, listCylInterSBJC, True)

                twallInfo.interZMModule += GetNeedSubArea(curFace, listCylInterZM, True)
                twallInfo.interPoleModule += GetNeedSubArea(curFace, listCylInterPole, True)
                twallInfo.InterRFQPoleModule += GetNeedSubArea(curFace, listCylInterPoleRFQ, True)
                twallInfo.interHJDModule += GetNeedSubArea(curFace, listCylInterHJD, True)
                ' Wall1 and Wall2 cylinder areas both go into interTWallModule, matching the
                ' shared priority 13 used on planar faces.
                twallInfo.interTWallModule += GetNeedSubArea(curFace, listCylInterWall1, True)
                twallInfo.interTWallModule += GetNeedSubArea(curFace, listCylInterWall2, True)
                ' On wall faces, cylindrical girder areas are added whatever isDedWallEndGirder
                ' is; only the end-face branch checks that flag.
                twallInfo.interGirderModule += GetNeedSubArea(curFace, listCylInterGirder, True)
                twallInfo.InterRFQGirderModule += GetNeedSubArea(curFace, listCylInterGirderRFQ, True)
                twallInfo.interBoardModule += GetNeedSubArea(curFace, listCylInterBoard, True)
                twallInfo.interMCDModule += GetNeedSubArea(curFace, listCylInterMCD, True)
                twallInfo.interStairsModule += GetNeedSubArea(curFace, listCylInterStairs, True)
                twallInfo.interStairsLandingModule += GetNeedSubArea(curFace, listCylInterStairsLanding, True)
                twallInfo.interYXModule += GetNeedSubArea(curFace, listCylInterYX, True)
                twallInfo.interLJYModule += GetNeedSubArea(curFace, listCylInterLJY, True)
                twallInfo.interLBModule += GetNeedSubArea(curFace, listCylInterLB, True)
            End If
        Next

        '包括已经存在的头
        If isAddEnd Then
            ' End faces reuse every split list built for the wall faces, so the wall solid is not
            ' split again for them. Only girders differ, using the end lists when
            ' isDedWallEndGirder is set. When isAddEnd is False, colDtFace is never read.
            For Each curFace As Face In colDtFace
                '如果是平面
                If TypeOf curFace Is PlanarFace Then
                    '处理墙头
                    Dim isNormalZ As Boolean = False
                    ' The end faces use the same horizontal test as the wall faces, so an end face
                    ' with normal Z of -1 or +1 within PRECISION is flattened without axisInfo.
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                            Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isNormalZ = True
                    End If
                    ' An end face for which GetRelativeCoordinate returns False is skipped. On
                    ' success the shared axisInfo used by the wall-face loop is overwritten with
                    ' this face's axes.
                    If CalcGeometry3D.GetRelativeCoordinate(curFace, pl1, pl2, pOri, pVex, pVey, xyzRef) Then
                        axisInfo.axisX = pl1
                        axisInfo.axisY = pl2
                        axisInfo.originPt = pOri
                        axisInfo.vectorX = pVex
                        axisInfo.vectorY = pVey
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        ' The end-face pieces are produced exactly as for wall faces, chosen by
                        ' isNormalZ.
                        Dim areaGraphySet() As GraphicsWithHole = Nothing
                        If isNormalZ Then
                            CalcTransform.TransformFaceToAreaGraphy(curFace, areaGraphySet)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, areaGraphySet)
                        End If
                        If Not areaGraphySet Is Nothing Then
                            ' Each end-face piece gets its own candidate list and its own
                            ' resolution, independent of the wall-face pieces already booked.
                            For Each basicGraphy As GraphicsWithHole In areaGraphySet
                                ' The end-face candidates differ from the wall-face ones in three
                                ' places. Girders are matched only when isDedWallEndGirder is set,
                                ' and then against the end lists. MCD passes both its difference
                                ' and intersection lists, and LB passes both lists too.
                                Dim colTxt As List(Of BasicOverObjClass1) = Nothing
                                '计算墙头与YZZ相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZZ, listInterYZZ, axisInfo, 1, colTxt)

                                '计算墙头与YZL相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZL, listInterYZL, axisInfo, 1, colTxt)

                                '计算墙头与YZQ相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZQ, listInterYZQ, axisInfo, 1, colTxt)

                                '计算墙头与YB相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZB, listInterYZB, axisInfo, 1, colTxt)

                                '计算墙头与YTB相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZYTB, listInterYZYTB, axisInfo, 1, colTxt)

                                '计算墙头与KTB相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZKTB, listInterYZKTB, axisInfo, 1, colTxt)

                                '计算墙头与YZLT相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifYZLT, listInterYZLT, axisInfo, 1, colTxt)

                                '计算墙头与MTJ相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifMTJ, listInterMTJ, axisInfo, 2, colTxt)

                                '计算墙头与DLJC相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifDLJC, listInterDLJC, axisInfo, 3, colTxt)

                                '计算墙头与ZD相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifZD, listInterZD, axisInfo, 4, colTxt)

                                '计算墙头与JSJ相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifJSJ, listInterJSJ, axisInfo, 5, colTxt)

                                '计算墙头与JCL相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifJCL, listInterJCL, axisInfo, 6, colTxt)

                                '计算墙头与TXJC相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifTXJC, listInterTXJC, axisInfo, 7, colTxt)

                                '计算墙头与SBJC相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifSBJC, listInterSBJC, axisInfo, 8, colTxt)

                                '计算墙头与ZM相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifZM, listInterZM, axisInfo, 9, colTxt)

                                '计算墙头与柱子相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifPole, listInterPole, axisInfo, 10, colTxt)

                                '计算墙头与入墙孔相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifPoleRFQ, listInterPoleRFQ, axisInfo, 11, colTxt)

                                '计算墙头与HJD相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifHJD, listInterHJD, axisInfo, 12, colTxt)

                                '计算墙头与相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                        listDifWall1, listInterWall1, axisInfo, 13, colTxt)

                                '计算墙头与墙相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifWall2, axisInfo, 13, colTxt)

                                ' When isDedWallEndGirder is False, no priority 14 or 15 candidate
                                ' is produced for an end face, so end faces then add nothing to
                                ' either girder total through this path.
                                If isDedWallEndGirder Then
                                    '计算墙头与梁相交的面积化图形
                                    GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifGirderEnd, axisInfo, 14, colTxt)
                                    '计算墙头与梁相交的面积化图形
                                    GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                           listDifGirderRFQEnd, axisInfo, 15, colTxt)
                                End If

                                '计算墙头与板相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifBoard, listInterBoard, axisInfo, 16, colTxt)

                                '计算墙头与墙孔洞相交的面积化图形
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifMCD, listInterMCD, axisInfo, 17, colTxt)

                                '计算墙头与楼梯相交面积化面
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifStairs, axisInfo, 18, colTxt)

                                '计算墙头与楼梯平台相交面积化面
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifStairsLanding, axisInfo, 19, colTxt)

                                '计算墙头与YX相交面积化面
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifYX, axisInfo, 20, colTxt)

                                '计算墙头与LJY相交面积化面
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifLJY, axisInfo, 21, colTxt)

                                '计算墙头与LB相交面积化面
                                GetAreaGraphyParam(basicGraphy, curFace, isNormalZ,
                                       listDifLB, listInterLB, axisInfo, 22, colTxt)

                                '取最小值
                                If Not colTxt Is Nothing AndAlso colTxt.Count <> 0 Then
                                    '将所有文字集合按优先级排序，得到结果文字集合
                                    '新建真正文字
                                    Dim realTxt As New BasicOverObjClass1
                                    ' As for wall faces, priority 0 places the whole piece below
                                    ' every candidate priority from 1 to 22.
                                    realTxt.priority = 0    '其实是算最小值
                                    realTxt.obj = basicGraphy
                                    '从文字集合中找最小的面 
                                    Dim colTxt2 As List(Of BasicOverObjClass) = Nothing
                                    ' colTxt2 is new for each end-face piece and starts as
                                    ' Nothing, so no survivors carry over from an earlier piece or
                                    ' from the wall faces.
                                    GetModuleOverObj(realTxt, colTxt, colTxt2)

                                    ' Any nonzero Count reads as True, so a non-empty result is
                                    ' booked.
                                    If Not colTxt2 Is Nothing AndAlso colTxt2.Count Then
                                        For Each t As BasicOverObjClass In colTxt2
                                            ' The same division by 1,000,000 as on wall faces: a
                                            ' CalcArea of 500,000 adds 0.5.
                                            Dim area = t.obj.CalcArea / 1000.0 / 1000.0
                                            Select Case t.priority
                                                Case 1
                                                    ' Priority 1 on end faces is resolved by the
                                                    ' element's component code exactly as on wall faces,
                                                    ' with the same codes and the same totals.
                                                    Dim ei As Element = PubModule.m_doc.GetElement(New ElementId(t.id))
                                                    Dim comCode As String = MemoryProperDataClass.GetComponentClassName(ei, PubModule.m_doc, "6004")
                                                    If comCode = "600401" Then
                                                        twallInfo.interYZZModule += area
                                                    ElseIf comCode = "600402" Then
                                                        twallInfo.interYZLModule += area
                                                    ElseIf comCode = "600403" OrElse comCode = "600404" Then
                                                        twallInfo.interYZQModule += area
                                                    ElseIf comCode = "600405" Then
                                                        twallInfo.interYZNEQModule += area
                                                    ElseIf comCode = "600301" Then
                                                        twallInfo.interYZBModule += area
                                                    ElseIf comCode = "600302" Then
                                                        twallInfo.interYZYTBModule += area
                                                    ElseIf comCode = "600303" Then
                                                        twallInfo.interYZKTBModule += area
                                                    ElseIf comCode = "600406" Then
                                                        twallInfo.interYZLTModule += area
                                                    End If
                                                Case 2
                                                    twallInfo.interMTJModule += area
                                                Case 3
                                                    twallInfo.interDLJCModule += area
                                                Case 4
                                                    twallInfo.interZDModule += area
                                                Case 5
                                                    twallInfo.interJSJModule += area
                                                Case 6
                                                    twallInfo.interJCLModule += area
                                                Case 7
                                                    twallInfo.interTXJCModule += area
                                                Case 8
                                                    twallInfo.interSBJCModule += area
                                                Case 9
                                                    twallInfo.interZMModule += area
                                                Case 10
                                                    twallInfo.interPoleModule += area
                                                Case 11
                                                    twallInfo.InterRFQPoleModule += area
                                                Case 12
                                                    twallInfo.interHJDModule += area
                                                Case 13
                                                    twallInfo.interTWallModule += area
                                                Case 14
                                                    ' This check repeats the guard on the matching
                                                    ' calls, so end-face girder areas reach
                                                    ' interGirderModule and InterRFQGirderModule only
                                                    ' under isDedWallEndGirder.
                                                    If isDedWallEndGirder Then
                                                        twallInfo.interGirderModule += area
                                                    End If
                                                Case 15
                                                    If isDedWallEndGirder Then
                                                        twallInfo.InterRFQGirderModule += area
                                                    End If
                                                Case 16
                                                    twallInfo.interBoardModule += area
                                                Case 17
                                                    twallInfo.interMCDModule += area
                                                Case 18
                                                    twallInfo.interStairsModule += area
                                                Case 19
                                                    twallInfo.interStairsLandingModule += area
                                                Case 20
                                                    twallInfo.interYXModule += area
                                                Case 21
                                                    twallInfo.interLJYModule += area
                                                Case 22
                                                    twallInfo.interLBModule += area
                                            End Select

                                            ' End-face ids go into the same keyed col3DCheckId, so
                                            ' an element already recorded from a wall face is not
                                            ' added again.
                                            If Not col3DCheckId.Contains(t.id.ToString) Then
                                                col3DCheckId.Add(t.id, t.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                    '如果是圆柱
                ElseIf TypeOf curFace Is CylindricalFace Then
                    '这里只考虑墙圆洞
                    If isHaveIntersectSolid Then
                        ' This branch is reached only when no cylindrical face appeared in
                        ' colFace. Otherwise the lists built there are reused unchanged and these
                        ' calls are skipped.
                        listCylInterYZZ = GetInterSolid(twallInterElem.colInterYZZ, iPSolid, colError, False)

                        listCylInterYZL = GetInterSolid(twallInterElem.colInterYZL, iPSolid, colError, False)

                        listCylInterYZQ = GetInterSolid(twallInterElem.colInterYZQ, iPSolid, colError, False)

                        listCylInterYZB = GetInterSolid(twallInterElem.colInterYZB, iPSolid, colError, False)

                        listCylInterYZYTB = GetInterSolid(twallInterElem.colInterYZYTB, iPSolid, colError, False)

                        listCylInterYZKTB = GetInterSolid(twallInterElem.colInterYZKTB, iPSolid, colError, False)

                        listCylInterYZLT = GetInterSolid(twallInterElem.colInterYZLT, iPSolid, colError, False)

                        listCylInterZD = GetInterSolid(twallInterElem.colInterZD, iPSolid, colError, False)

                        listCylInterMTJ = GetInterSolid(twallInterElem.colInterMTJ, iPSolid, colError, False)

                        listCylInterJSJ = GetInterSolid(twallInterElem.colInterJSJ, iPSolid, colError, False)

                        listCylInterJCL = GetInterSolid(twallInterElem.colInterJCL, iPSolid, colError, False)

                        listCylInterDLJC = GetInterSolid(twallInterElem.colInterDLJC, iPSolid, colError, False)

                        listCylInterTXJC = GetInterSolid(twallInterElem.colInterTXJC, iPSolid, colError, False)

                        listCylInterSBJC = GetInterSolid(twallInterElem.colInterSBJC, iPSolid, colError, False)

                        listCylInterZM = GetInterSolid(twallInterElem.colInterZM, iPSolid, colError, False)

                        listCylInterPole = GetInterSolid(twallInterElem.colInterPole, iPSolid, colError, False)

                        listCylInterPoleRFQ = GetInterSolid(twallInterElem.listInterRFQPole, iPSolid, colError, False)

                        listCylInterHJD = GetInterSolidHJD(twallInterElem.colInterHJD, iPSolid, colError, False)

                        listCylInterWall1 = GetInterSolid(twallInterElem.colInterTWall1, iPSolid, colError, False)

                        listCylInterWall2 = GetInterSolid(twallInterElem.colInterTWall2, iPSolid, colError, False)

                        listCylInterGirder = GetInterSolid(twallInterElem.colInterGirder, iPSolid, colError, False)

                        listCylInterGirderRFQ = GetInterSolid(twallInterElem.listInterRFQGirder, iPSolid, colError, False)

                        listCylInterBoard = GetInterSolid(twallInterElem.colInterBoard, iPSolid, colError, False)

                        listCylInterMCD = GetInterSolid(twallInterElem.colInterMCD, iPSolid, colError, False)

                        listCylInterStairs = GetInterSolid(twallInterElem.colInterStairs, iPSolid, colError, False)

                        listCylInterStairsLanding = GetInterSolid(twallInterElem.colInterStairsLanding, iPSolid, colError, False)

                        listCylInterYX = GetInterSolid(twallInterElem.colInterYX, iPSolid, colError, False)

                        listCylInterLJY = GetInterSolid(twallInterElem.colInterLJY, iPSolid, colError, False)

                        listCylInterLB = GetInterSolid(twallInterElem.colInterLB, iPSolid, colError, False)

                        ' From here on every cylindrical face, in this loop or none remaining,
                        ' reuses the lists just built.
                        isHaveIntersectSolid = False
                    End If

                    ' Cylindrical end faces add each group's covered area straight to its total,
                    ' as on wall faces, with no priority resolution and no ids recorded.
                    twallInfo.interYZZModule += GetNeedSubArea(curFace, listCylInterYZZ, True)
                    twallInfo.interYZLModule += GetNeedSubArea(curFace, listCylInterYZL, True)
                    twallInfo.interYZQModule += GetNeedSubArea(curFace, listCylInterYZQ, True)
                    twallInfo.interYZBModule += GetNeedSubArea(curFace, listCylInterYZB, True)
                    twallInfo.interYZYTBModule += GetNeedSubArea(curFace, listCylInterYZYTB, True)
                    twallInfo.interYZKTBModule += GetNeedSubArea(curFace, listCylInterYZKTB, True)
                    twallInfo.interYZLTModule += GetNeedSubArea(curFace, listCylInterYZLT, True)

                    twallInfo.interZDModule += GetNeedSubArea(curFace, listCylInterZD, True)

                    twallInfo.interMTJModule += GetNeedSubArea(curFace, listCylInterMTJ, True)

                    twallInfo.interJSJModule += GetNeedSubArea(curFace, listCylInterJSJ, True)
                    twallInfo.interJCLModule += GetNeedSubArea(curFace, listCylInterJCL, True)
                    twallInfo.interDLJCModule += GetNeedSubArea(curFace, listCylInterDLJC, True)
                    twallInfo.interTXJCModule += GetNeedSubArea(curFace, listCylInterTXJC, True)
                    twallInfo.interSBJCModule += GetNeedSubArea(curFace, listCylInterSBJC, True)


                    twallInfo.interZMModule += GetNeedSubArea(curFace, listCylInterZM, True)
                    twallInfo.interPoleModule += GetNeedSubArea(curFace, listCylInterPole, True)
                    twallInfo.InterRFQPoleModule += GetNeedSubArea(curFace, listCylInterPoleRFQ, True)
                    twallInfo.interHJDModule += GetNeedSubArea(curFace, listCylInterHJD, True)
                    ' Both wall groups again feed the one interTWallModule total.
                    twallInfo.interTWallModule += GetNeedSubArea(curFace, listCylInterWall1, True)
                    twallInfo.interTWallModule += GetNeedSubArea(curFace, listCylInterWall2, True)
                    ' Unlike wall faces, cylindrical end faces add girder areas only when
                    ' isDedWallEndGirder is set. When they do, they use the full girder cylinder
                    ' lists rather than the end split lists.
                    If isDedWallEndGirder Then
                        twallInfo.interGirderModule += GetNeedSubArea(curFace, listCylInterGirder, True)
                        twallInfo.InterRFQGirderModule += GetNeedSubArea(curFace, listCylInterGirderRFQ, True)
                    End If
                    ' Board, MCD, stairs, stairs landing, YX, LJY and LB cylinder areas are added
                    ' unconditionally, as on wall faces.
                    twallInfo.interBoardModule += GetNeedSubArea(curFace, listCylInterBoard, True)
                    twallInfo.interMCDModule += GetNeedSubArea(curFace, listCylInterMCD, True)
                    twallInfo.interStairsModule += GetNeedSubArea(curFace, listCylInterStairs, True)
                    twallInfo.interStairsLandingModule += GetNeedSubArea(curFace, listCylInterStairsLanding, True)
                    twallInfo.interYXModule += GetNeedSubArea(curFace, listCylInterYX, True)
                    twallInfo.interLJYModule += GetNeedSubArea(curFace, listCylInterLJY, True)
                    twallInfo.interLBModule += GetNeedSubArea(curFace, listCylInterLB, True)
                End If
            Next
        End If

        ' Errors gathered in colError by all split and intersection helpers are reported once,
        ' after both face loops, against curEle with calcItem. calcItem is used nowhere else in
        ' this method.
        AddErrorInfo(curEle, colError, calcItem)
        ' The returned object carries only the summed totals; the per-piece geometry, the
        ' candidate lists and the split solids are not kept.
        Return twallInfo

    End Function

#End Region

#End Region

End Class
