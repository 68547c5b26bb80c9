' Works out how much of one wall's surface is covered by each category of intersecting component,
' and returns the totals in a TWallModuleInfo. First, every category collection in twallInterElem
' is cut against the wall solid by helper routines. These fill intersection and difference
' SolidInfo lists and receive a scratch id collection. Each planar wall face is then split into
' GraphicsWithHole regions, and every category's solids are projected onto each region as
' candidates tagged with a priority code. GetModuleOverObj settles those candidates, and each
' returned piece's area is added to the field its code selects. Cylindrical faces instead use
' merged intersection solids, built once on demand and measured with GetNeedSubArea. End faces in
' colDtFace get the same treatment only when isAddEnd is set, and the scratch ids go to
' AddErrorInfo before the totals are returned.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports CADLib
Imports GeometryLib
Imports ElevationLib
Imports RevitCXConversionLib
Imports GraphicsMathLib


Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "计算墙体内的模块面积"
    ''' <summary>
    ''' 获取墙体内的模块面积
    ''' 步骤：1、求与含有体嵌入构件求交，合并各自相交的Solid，并对合并Solid上的各墙面判断，求工程量。getInterMerageSolid
    '''         2、求与墙体嵌入构件求差，求差后的Solid上的各墙面判断，求工程量。getDiffSolid
    '''         3、与其他不规则的墙体求差，求差后的Solid上的各墙面判断，求工程量。getDiffSolid
    ''' </summary>
    ''' <param name="curSolid">墙体形成实体</param>
    ''' <param name="isDedUnparallel">是否扣除不平行墙</param>
    ''' <param name="colFace">墙体上所有面</param>
    Private Function GetTQIntersectArea(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean,
                                        ByVal colFace As List(Of Face), ByVal isAddEnd As Boolean, ByVal colDtFace As List(Of Face), ByVal isDedWallEndGirder As Boolean, twallInterElem As TWallInterElem,
                                        ByRef col3DCheckId As Collection, ByVal calcItem As String) As TWallModuleInfo
        ' Every booking below only adds to fields of this one object, so a category that never
        ' meets the wall keeps whatever value a new TWallModuleInfo starts with.
        Dim result As New TWallModuleInfo
        ' This local is never reassigned in this method, so every category below is cut against
        ' the same wall solid reference, not against what an earlier category left behind.
        Dim curWallSolid As Solid = curSolid '墙体与各模块相交之后，获取各模块墙体余下的实体，从中求墙体正立面上的面积

        ' The scratch collection is passed to every helper and list builder and finally to
        ' AddErrorInfo. It is kept apart from the caller's col3DCheckId, which receives only the
        ' ids of components whose area is actually booked below.
        Dim col3DCheckIdTemp As New Collection
        Dim colInterSolid As New Collection

        ' Each category gets three lists. The intersection and difference lists are filled right
        ' away for the planar-face passes. The merge list stays an empty list unless a cylindrical
        ' face is met, in which case it is replaced by the list-returning GetInterSolid overload.
        Dim listInterSolidYZZ As New List(Of SolidInfo) '相交
        Dim listDiffSolidYZZ As New List(Of SolidInfo) '相差
        Dim listMergeSolidYZZ As New List(Of SolidInfo) '合并
        ' YZZ, YZL, YZQ, YZB, YZYTB and YZKTB each call their own GetInterAndDiffSolid variant,
        ' while YZLT further down uses the general one. All seven later pass the same priority
        ' code 1, so on planar faces their areas are told apart only by the class name looked up
        ' for each booked element.
        GetInterAndDiffSolidYZZ(curWallSolid, twallInterElem.colInterYZZ, listInterSolidYZZ, listDiffSolidYZZ, col3DCheckIdTemp, False)

        Dim listInterSolidYZL As New List(Of SolidInfo)
        Dim listDiffSolidYZL As New List(Of SolidInfo)
        Dim listMergeSolidYZL As New List(Of SolidInfo)
        GetInterAndDiffSolidYZL(curWallSolid, twallInterElem.colInterYZL, listInterSolidYZL, listDiffSolidYZL, col3DCheckIdTemp, False)

        Dim listInterSolidYZQ As New List(Of SolidInfo)
        Dim listDiffSolidYZQ As New List(Of SolidInfo)
        Dim listMergeSolidYZQ As New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(curWallSolid, twallInterElem.colInterYZQ, listInterSolidYZQ, listDiffSolidYZQ, col3DCheckIdTemp, False)

        Dim listInterSolidYZB As New List(Of SolidInfo)
        Dim listDiffSolidYZB As New List(Of SolidInfo)
        Dim listMergeSolidYZB As New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(curWallSolid, twallInterElem.colInterYZB, listInterSolidYZB, listDiffSolidYZB, col3DCheckIdTemp, False)

        Dim listInterSolidYZYTB As New List(Of SolidInfo)
        Dim listDiffSolidYZYTB As New List(Of SolidInfo)
        Dim listMergeSolidYZYTB As New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(curWallSolid, twallInterElem.colInterYZYTB, listInterSolidYZYTB, listDiffSolidYZYTB, col3DCheckIdTemp, False)

        Dim listInterSolidYZKTB As New List(Of SolidInfo)
        Dim listDiffSolidYZKTB As New List(Of SolidInfo)
        Dim listMergeSolidYZKTB As New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(curWallSolid, twallInterElem.colInterYZKTB, listInterSolidYZKTB, listDiffSolidYZKTB, col3DCheckIdTemp, False)

        Dim listInterSolidYZLT As New List(Of SolidInfo)
        Dim listDiffSolidYZLT As New List(Of SolidInfo)
        Dim listMergeSolidYZLT As New List(Of SolidInfo)
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterYZLT, listInterSolidYZLT, listDiffSolidYZLT, col3DCheckIdTemp, False)

        Dim listInterSolidZD As New List(Of SolidInfo)
        Dim listDiffSolidZD As New List(Of SolidInfo)
        Dim listMergeSolidZD As New List(Of SolidInfo)
        ' ZD, MTJ, JSJ, JCL, TXJC, DLJC, SBJC, ZM, Pole, RFQPole and TWall1 go through the
        ' GetInterSolid overload that takes the wall solid first and fills both an intersection
        ' and a difference list. This is the same argument shape as GetInterAndDiffSolid.
        GetInterSolid(curWallSolid, twallInterElem.colInterZD, listInterSolidZD, listDiffSolidZD, col3DCheckIdTemp, False)

        Dim listInterSolidMtj As New List(Of SolidInfo)
        Dim listDiffSolidMtj As New List(Of SolidInfo)
        Dim listMergeSolidMtj As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterMTJ, listInterSolidMtj, listDiffSolidMtj, col3DCheckIdTemp, False)

        Dim listInterSolidJsj As New List(Of SolidInfo)
        Dim listDiffSolidJsj As New List(Of SolidInfo)
        Dim listMergeSolidJsj As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterJSJ, listInterSolidJsj, listDiffSolidJsj, col3DCheckIdTemp, False)

        Dim listInterSolidJCL As New List(Of SolidInfo)
        Dim listDiffSolidJCL As New List(Of SolidInfo)
        Dim listMergeSolidJCL As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterJCL, listInterSolidJCL, listDiffSolidJCL, col3DCheckIdTemp, False)

        Dim listInterSolidTXJC As New List(Of SolidInfo)
        Dim listDiffSolidTXJC As New List(Of SolidInfo)
        Dim listMergeSolidTXJC As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterTXJC, listInterSolidTXJC, listDiffSolidTXJC, col3DCheckIdTemp, False)

        Dim listInterSolidDLJC As New List(Of SolidInfo)
        Dim listDiffSolidDLJC As New List(Of SolidInfo)
        Dim listMergeSolidDLJC As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterDLJC, listInterSolidDLJC, listDiffSolidDLJC, col3DCheckIdTemp, False)

        Dim listInterSolidSBJC As New List(Of SolidInfo)
        Dim listDiffSolidSBJC As New List(Of SolidInfo)
        Dim listMergeSolidSBJC As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterSBJC, listInterSolidSBJC, listDiffSolidSBJC, col3DCheckIdTemp, False)

        Dim listInterSolidZM As New List(Of SolidInfo)
        Dim listDiffSolidZM As New List(Of SolidInfo)
        Dim listMergeSolidZM As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterZM, listInterSolidZM, listDiffSolidZM, col3DCheckIdTemp, False)

        Dim listInterSolidPole As New List(Of SolidInfo)
        Dim listDiffSolidPole As New List(Of SolidInfo)
        Dim listMergeSolidPole As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterPole, listInterSolidPole, listDiffSolidPole, col3DCheckIdTemp, False)

        Dim listInterSolidRFQPole As New List(Of SolidInfo)
        Dim listDiffSolidRFQPole As New List(Of SolidInfo)
        Dim listMergeSolidRFQPole As New List(Of SolidInfo)
        ' RFQPole, and later RFQGirder, are read from members named listInter… rather than
        ' colInter…, but they are passed exactly like the other category collections in both the
        ' planar and the cylindrical passes.
        GetInterSolid(curWallSolid, twallInterElem.listInterRFQPole, listInterSolidRFQPole, listDiffSolidRFQPole, col3DCheckIdTemp, False)

        Dim listInterSolidHJD As New List(Of SolidInfo)
        Dim listDiffSolidHJD As New List(Of SolidInfo)
        Dim listMergeSolidHJD As New List(Of SolidInfo)
        ' HJD has its own routine here and its own list-returning GetInterSolidHJD in the
        ' cylindrical passes; every other category shares the general builders.
        GetInterSolidHJD(curWallSolid, twallInterElem.colInterHJD, listInterSolidHJD, listDiffSolidHJD, col3DCheckIdTemp, False)

        Dim listInterSolidTWall1 As New List(Of SolidInfo)
        Dim listDiffSolidTWall1 As New List(Of SolidInfo)
        Dim listMergeSolidTWall1 As New List(Of SolidInfo)
        GetInterSolid(curWallSolid, twallInterElem.colInterTWall1, listInterSolidTWall1, listDiffSolidTWall1, col3DCheckIdTemp, False)

        Dim listInterSolidTWall2 As New List(Of SolidInfo)
        Dim listDiffSolidTWall2 As New List(Of SolidInfo)
        Dim listMergeSolidTWall2 As New List(Of SolidInfo)
        ' TWall2 uses GetInterAndDiffSolid while TWall1 uses GetInterSolid. Both are later booked
        ' under code 13 into interTWallModule, and for TWall2 only the difference list reaches the
        ' planar passes.
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterTWall2, listInterSolidTWall2, listDiffSolidTWall2, col3DCheckIdTemp, False)

        Dim listInterSolidGirder As New List(Of SolidInfo)
        Dim listDiffSolidGirder As New List(Of SolidInfo)
        Dim listMergeSolidGirder As New List(Of SolidInfo)
        ' Only the two girder categories receive the four deduction switches.
        ' GetInterAndDiffSolid1 and GetInterAndDiffSolid2 get isDedParallel1 to 3 and
        ' isDedUnparallel, so the girder lists used on wall faces depend on those switches. The
        ' end-face girder lists built below and the cylindrical girder lists do not.
        GetInterAndDiffSolid1(curWallSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, twallInterElem.colInterGirder, listInterSolidGirder, listDiffSolidGirder, col3DCheckIdTemp, False) '框架梁嵌入墙 2018.06.25

        Dim listInterSolidRFQGirder As New List(Of SolidInfo)
        Dim listDiffSolidRFQGirder As New List(Of SolidInfo)
        Dim listMergeSolidRFQGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid2(curWallSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, twallInterElem.listInterRFQGirder, listInterSolidRFQGirder, listDiffSolidRFQGirder, col3DCheckIdTemp, False)

        ' This second set of girder lists is filled from the same girder collections, but through
        ' the plain GetInterAndDiffSolid with no deduction switches. Only the end-face pass reads
        ' it.
        Dim listInterSolidGirder1 As New List(Of SolidInfo) '墙端点梁
        Dim listDiffSolidGirder1 As New List(Of SolidInfo) '墙端点梁
        Dim listMergeSolidGirder1 As New List(Of SolidInfo)
        Dim listInterSolidRFQGirder1 As New List(Of SolidInfo) 'RFQ
        Dim listDiffSolidRFQGirder1 As New List(Of SolidInfo)
        Dim listMergeSolidRFQGirder1 As New List(Of SolidInfo)
        ' With isDedWallEndGirder False both …1 lists stay empty. The end-face pass then also
        ' skips the calls that would read them and the bookings for codes 14 and 15, so end faces
        ' get no girder area at all.
        If isDedWallEndGirder = True Then
            GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterGirder, listInterSolidGirder1, listDiffSolidGirder1, col3DCheckIdTemp, False) '框架梁嵌入墙 2018.06.25
            GetInterAndDiffSolid(curWallSolid, twallInterElem.listInterRFQGirder, listInterSolidRFQGirder1, listDiffSolidRFQGirder1, col3DCheckIdTemp, False)
        End If

        Dim listInterSolidBoard As New List(Of SolidInfo)
        Dim listDiffSolidBoard As New List(Of SolidInfo)
        Dim listMergeSolidBoard As New List(Of SolidInfo)
        ' Board keeps both of its lists and passes both to the planar passes under code 16.
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterBoard, listInterSolidBoard, listDiffSolidBoard, col3DCheckIdTemp, False)

        Dim listInterSolidStairs As New List(Of SolidInfo)
        Dim listDiffSolidStairs As New List(Of SolidInfo)
        Dim listMergeSolidStairsLanding As New List(Of SolidInfo)
        ' listInterSolidStairs and listDiffSolidStairs are filled from colInterStairsLanding here,
        ' and the next pair from colInterStairs. Combined with codes 18 and 19 below, this routes
        ' colInterStairs to interStairsModule and colInterStairsLanding to
        ' interStairsLandingModule, the same mapping the cylindrical passes use.
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterStairsLanding, listInterSolidStairs, listDiffSolidStairs, col3DCheckIdTemp, False)

        Dim listInterSolidStairsLanding As New List(Of SolidInfo)
        Dim listDiffSolidStairsLanding As New List(Of SolidInfo)
        Dim listMergeSolidStairs As New List(Of SolidInfo)
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterStairs, listInterSolidStairsLanding, listDiffSolidStairsLanding, col3DCheckIdTemp, False)

        Dim listInterSolidMCD As New List(Of SolidInfo)
        Dim listDiffSolidMCD As New List(Of SolidInfo)
        Dim listMergeSolidMCD As New List(Of SolidInfo)
        ' MCD has its own routine. On wall faces only its intersection list is projected; on end
        ' faces both its difference and intersection lists are.
        GetInterAndDiffSolidMCD(curWallSolid, twallInterElem.colInterMCD, listInterSolidMCD, listDiffSolidMCD, col3DCheckIdTemp, False)

        Dim listInterSolidYX As New List(Of SolidInfo)
        Dim listDiffSolidYX As New List(Of SolidInfo)
        Dim listMergeSolidYX As New List(Of SolidInfo)
        ' YX, TYTG, LJY and LB use the general builder. On wall faces only their difference lists
        ' are projected; on end faces LB also passes its intersection list.
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterYX, listInterSolidYX, listDiffSolidYX, col3DCheckIdTemp, False)

        Dim listInterSolidTYTG As New List(Of SolidInfo)
        Dim listDiffSolidTYTG As New List(Of SolidInfo)
        Dim listMergeSolidTYTG As New List(Of SolidInfo)
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterTYTG, listInterSolidTYTG, listDiffSolidTYTG, col3DCheckIdTemp, False)

        Dim listInterSolidLJY As New List(Of SolidInfo)
        Dim listDiffSolidLJY As New List(Of SolidInfo)
        Dim listMergeSolidLJY As New List(Of SolidInfo)
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterLJY, listInterSolidLJY, listDiffSolidLJY, col3DCheckIdTemp, False)

        Dim listInterSolidLB As New List(Of SolidInfo)
        Dim listDiffSolidLB As New List(Of SolidInfo)
        Dim listMergeSolidLB As New List(Of SolidInfo)
        GetInterAndDiffSolid(curWallSolid, twallInterElem.colInterLB, listInterSolidLB, listDiffSolidLB, col3DCheckIdTemp, False)

        ' xDir, yDir, origin, axisX and axisY are declared once, outside both face loops, and
        ' handed to GetRelativeCoordinate for every planar face in either pass. Their values are
        ' copied into axisInfo only when that call reports success.
        Dim xDir As Autodesk.Revit.DB.Line = Nothing '墙UV坐标系的X轴在XY平面上的投影
        Dim yDir As Autodesk.Revit.DB.Line = Nothing '墙UV坐标系的Y轴在XY平面上的投影
        Dim origin As XYZ = Nothing
        Dim axisX As XYZ = Nothing
        Dim axisY As XYZ = Nothing
        ' xRef and yRef are never changed in this method. Every face copies the same 0 values into
        ' axisInfo.xRef and axisInfo.yRef.
        Dim xRef As Double = 0 '求取法向量所需的参考向量在UV坐标系的U方向的分量 
        Dim yRef As Double = 0 '求取法向量所需的参考向量在UV坐标系的V方向的分量 
        ' xyzRef starts from E3DArrow, is passed to every GetRelativeCoordinate call, and is
        ' copied into axisInfo.xyzRef after each successful call.
        Dim xyzRef As String = E3DArrow '求取UV坐标系的X轴方向起始检索点
        ' A single AxisInformation instance is refilled for each planar face, so its fields always
        ' describe the face currently being processed. The TransformFaceToAreaGraphy overload for
        ' non-level faces reads it, so it must be filled before that call.
        Dim axisInfo As New MTJClass.AxisInformation
        ' isNewPor guards the lazy build of all merge lists. The first cylindrical face met,
        ' whether a wall face or an end face, builds them and clears the flag, and every later
        ' cylindrical face in either pass reuses them. A wall with only planar faces never runs
        ' these intersections.
        Dim isNewPor As Boolean = True
        '判断各墙上的面与各构件实体是否相交
        For Each curFace As Face In colFace
            If TypeOf curFace Is PlanarFace Then
                Dim isVertical As Boolean = False '是否与XY平面垂直
                ' The normal is sampled at parameter (0.5, 0.5), which for a planar face equals
                ' the normal everywhere. A Z component within PRECISION of +1 or -1 marks a level
                ' face and sets isVertical. Example: normal (0, 0, -1) gives |-1 + 1| = 0 <
                ' PRECISION, so isVertical is True. A side face with normal (1, 0, 0) gives |0 -
                ' 1| = 1 and |0 + 1| = 1, so it stays False.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isVertical = True
                End If

                '得到墙UV坐标系的X轴、Y轴在XY平面上的投影——xDir、yDir
                If True = CalcGeometry3D.GetRelativeCoordinate(curFace, xDir, yDir, origin, axisX, axisY, xyzRef) Then
                    axisInfo.axisX = xDir
                    axisInfo.axisY = yDir
                    axisInfo.originPt = origin
                    axisInfo.vectorX = axisX
                    axisInfo.vectorY = axisY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef

                    '将墙上面分解成AreaGraphy(数组）
                    Dim collAreaGraphy() As GraphicsWithHole = Nothing
                    ' Level faces are flattened with the overload that takes no frame. All other
                    ' planar faces use the overload that reads axisInfo, which was refilled just
                    ' above for this face.
                    If isVertical Then
                        CalcTransform.TransformFaceToAreaGraphy(curFace, collAreaGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, collAreaGraphy)
                    End If

                    ' A Nothing array means the face yielded no regions, and the face then
                    ' contributes nothing.
                    If Not collAreaGraphy Is Nothing Then
                        ' Each region of a face is judged on its own: candidate collection,
                        ' overlap settling and booking all repeat per region, so one face can book
                        ' area several times through several regions.
                        For Each curAreaGraphy As GraphicsWithHole In collAreaGraphy

                            '该面的AreaGraphy的XY平面的外边框和内边框与各Solid的XY平面的外边框和内边框的交集的相对面积进行判断
                            Dim resListOverObj As List(Of BasicOverObjClass1) = Nothing
                            ' Each GetAreaGraphyParam call compares one category's solids with the
                            ' region and may add overlap candidates tagged with the given code.
                            ' The code is the only link to a result field, through the Select Case
                            ' below, so a category passed with a wrong code is booked under
                            ' another category.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZZ, listInterSolidYZZ, axisInfo, 1, resListOverObj)

                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZL, listInterSolidYZL, axisInfo, 1, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZQ, listInterSolidYZQ, axisInfo, 1, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZB, listInterSolidYZB, axisInfo, 1, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZYTB, listInterSolidYZYTB, axisInfo, 1, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZKTB, listInterSolidYZKTB, axisInfo, 1, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZLT, listInterSolidYZLT, axisInfo, 1, resListOverObj)
                            ' Codes follow the Select Case below, not the order of these calls.
                            ' For example, DLJC passes 3 and ZD passes 4 even though ZD's lists
                            ' were built first.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidMtj, listInterSolidMtj, axisInfo, 2, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidDLJC, listInterSolidDLJC, axisInfo, 3, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidZD, listInterSolidZD, axisInfo, 4, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidJsj, listInterSolidJsj, axisInfo, 5, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidJCL, listInterSolidJCL, axisInfo, 6, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTXJC, listInterSolidTXJC, axisInfo, 7, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidSBJC, listInterSolidSBJC, axisInfo, 8, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidZM, listInterSolidZM, axisInfo, 9, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidPole, listInterSolidPole, axisInfo, 10, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidRFQPole, listInterSolidRFQPole, axisInfo, 11, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidHJD, listInterSolidHJD, axisInfo, 12, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTWall1, listInterSolidTWall1, axisInfo, 13, resListOverObj)
                            ' This and several later calls use the shorter overload with only one
                            ' solid list. TWall2 shares code 13 with TWall1, so both land in
                            ' interTWallModule.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTWall2, axisInfo, 13, resListOverObj) '幕墙类需特殊处理
                            ' On wall faces the girder candidates come from the lists built with
                            ' the four deduction switches, and they are booked under codes 14 and
                            ' 15 with no isDedWallEndGirder check.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidGirder, axisInfo, 14, resListOverObj) '框架梁嵌入墙 2018.06.25
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidRFQGirder, axisInfo, 15, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidBoard, listInterSolidBoard, axisInfo, 16, resListOverObj)
                            ' For MCD it is the intersection list, not a difference list, that
                            ' this shorter overload receives on wall faces.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listInterSolidMCD, axisInfo, 17, resListOverObj)
                            ' listDiffSolidStairsLanding holds the colInterStairs result, so code
                            ' 18 books stairs. The next call gives colInterStairsLanding code 19.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidStairsLanding, axisInfo, 18, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidStairs, axisInfo, 19, resListOverObj) '楼梯板将之归于楼板类
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYX, axisInfo, 20, resListOverObj)
                            ' TYTG, LJY and LB pass 21, 22 and 23, matching their Case branches
                            ' below.
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTYTG, axisInfo, 21, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidLJY, axisInfo, 22, resListOverObj)
                            GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidLB, axisInfo, 23, resListOverObj)

                            ' Booking happens only when at least one category produced a candidate
                            ' for this region; a region that met nothing skips GetModuleOverObj.
                            If Not resListOverObj Is Nothing AndAlso resListOverObj.Count <> 0 Then
                                ' The region itself is wrapped with priority 0 and handed to
                                ' GetModuleOverObj together with all candidates. The result lists
                                ' the pieces to book, each with its own priority code, element id
                                ' and region.
                                Dim curOverObj As New BasicOverObjClass1
                                curOverObj.priority = 0
                                curOverObj.obj = curAreaGraphy

                                Dim resOverObj As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(curOverObj, resListOverObj, resOverObj)
                                If Not resOverObj Is Nothing AndAlso resOverObj.Count <> 0 Then
                                    For Each curOver As BasicOverObjClass In resOverObj
                                        ' CalcArea is divided by 1000 twice, that is by 1,000,000.
                                        ' A piece whose region reports 3,200,000 adds 3.2 to the
                                        ' selected field.
                                        Dim curArea As Double = curOver.obj.CalcArea / 1000 / 1000
                                        Dim curPriority As Integer = curOver.priority
                                        ' A code that matches no Case adds no area, but the
                                        ' piece's id is still recorded in col3DCheckId below.
                                        Select Case curPriority
                                            Case 1
                                                '小模块
                                                Dim compClass As String = MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(curOver.id)), PubModule.m_doc, "层级")
                                                If compClass = "预留洞" Then
                                                    result.interYZZModule += curArea
                                                ElseIf compClass = "预埋件" Then
                                                    result.interYZLModule += curArea
                                                ElseIf compClass = "防雷引下线" OrElse compClass = "预留孔" Then
                                                    result.interYZQModule += curArea
                                                ElseIf compClass = "预留洞节点" Then
                                                    result.interYZNEQModule += curArea
                                                ElseIf compClass = "报警按钮及铃" Then
                                                    result.interYZBModule += curArea
                                                ElseIf compClass = "预埋防雷用避雷针" Then
                                                    result.interYZYTBModule += curArea
                                                ElseIf compClass = "电开口" Then
                                                    result.interYZKTBModule += curArea
                                                ElseIf compClass = "预留孔洞模块" Then
                                                    result.interYZLTModule += curArea
                                                End If
                                            Case 2
                                                result.interMTJModule += curArea
                                            Case 3
                                                result.interDLJCModule += curArea
                                            Case 4
                                                result.interZDModule += curArea
                                            Case 5
                                                result.interJSJModule += curArea
                                            Case 6
                                                result.interJCLModule += curArea
                                            Case 7
                                                result.interTXJCModule += curArea
                                            Case 8
                                                result.interSBJCModule += curArea
                                            Case 9
                                                result.interZMModule += curArea
                                            Case 10
                                                result.interPoleModule += curArea
                                            Case 11
                                                result.InterRFQPoleModule += curArea
                                            Case 12
                                                result.interHJDModule += curArea
                                            ' Code 13 gathers pieces from both TWall1 and TWall2
                                            ' into the single interTWallModule field.
                                            Case 13
                                                result.interTWallModule += curArea
                                            Case 14
                                                result.interGirderModule += curArea '框架梁嵌入墙 2018.06.25
                                            Case 15
                                                result.InterRFQGirderModule += curArea
                                            Case 16
                                                result.interBoardModule += curArea
                                            Case 17
                                                result.interMCDModule += curArea
                                            Case 18
                                                ' Given how the stairs lists were filled, code 18
                                                ' carries colInterStairs pieces and code 19 carries
                                                ' colInterStairsLanding pieces.
                                                result.interStairsModule += curArea
                                            Case 19
                                                result.interStairsLandingModule += curArea
                                            Case 20
                                                result.interYXModule += curArea
                                            Case 21
                                                result.interTYTGModule += curArea
                                            Case 22
                                                result.interLJYModule += curArea
                                            Case 23
                                                result.interLBModule += curArea
                                        End Select
                                        ' col3DCheckId is the caller's keyed Collection, passed
                                        ' ByRef. Collection.Add throws on a duplicate key, so this
                                        ' Contains check stops an element met on several regions
                                        ' or faces from being added twice. The id is stored as the
                                        ' item and its string form as the key.
                                        If Not col3DCheckId.Contains(curOver.id.ToString) Then
                                            col3DCheckId.Add(curOver.id, curOver.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf curFace Is CylindricalFace Then
                If isNewPor Then
                    ' The merge lists are rebuilt from the raw collections in twallInterElem, not
                    ' from the lists made earlier. Every category, girders included, uses the
                    ' list-returning GetInterSolid (HJD its own variant), so the four deduction
                    ' switches have no effect on curved faces.
                    listMergeSolidYZZ = GetInterSolid(twallInterElem.colInterYZZ, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZL = GetInterSolid(twallInterElem.colInterYZL, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZQ = GetInterSolid(twallInterElem.colInterYZQ, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZB = GetInterSolid(twallInterElem.colInterYZB, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZYTB = GetInterSolid(twallInterElem.colInterYZYTB, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZKTB = GetInterSolid(twallInterElem.colInterYZKTB, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYZLT = GetInterSolid(twallInterElem.colInterYZLT, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidMtj = GetInterSolid(twallInterElem.colInterMTJ, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidJsj = GetInterSolid(twallInterElem.colInterJSJ, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidJCL = GetInterSolid(twallInterElem.colInterJCL, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidDLJC = GetInterSolid(twallInterElem.colInterDLJC, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidTXJC = GetInterSolid(twallInterElem.colInterTXJC, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidSBJC = GetInterSolid(twallInterElem.colInterSBJC, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidZD = GetInterSolid(twallInterElem.colInterZD, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidZM = GetInterSolid(twallInterElem.colInterZM, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidPole = GetInterSolid(twallInterElem.colInterPole, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidRFQPole = GetInterSolid(twallInterElem.listInterRFQPole, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidHJD = GetInterSolidHJD(twallInterElem.colInterHJD, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidTWall1 = GetInterSolid(twallInterElem.colInterTWall1, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidTWall2 = GetInterSolid(twallInterElem.colInterTWall2, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidGirder = GetInterSolid(twallInterElem.colInterGirder, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidRFQGirder = GetInterSolid(twallInterElem.listInterRFQGirder, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidBoard = GetInterSolid(twallInterElem.colInterBoard, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidMCD = GetInterSolid(twallInterElem.colInterMCD, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidStairs = GetInterSolid(twallInterElem.colInterStairs, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidStairsLanding = GetInterSolid(twallInterElem.colInterStairsLanding, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidYX = GetInterSolid(twallInterElem.colInterYX, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidTYTG = GetInterSolid(twallInterElem.colInterTYTG, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidLJY = GetInterSolid(twallInterElem.colInterLJY, curWallSolid, col3DCheckIdTemp, False)
                    listMergeSolidLB = GetInterSolid(twallInterElem.colInterLB, curWallSolid, col3DCheckIdTemp, False)
                    ' Clearing the flag after the full build keeps any later cylindrical face,
                    ' including end faces in the second pass, from repeating these intersections.
                    isNewPor = False
                End If
                ' On curved faces each YZ… category maps straight to its own field without the
                ' class-name lookup used for code 1, so interYZNEQModule never grows here.
                result.interYZZModule += GetNeedSubArea(curFace, listMergeSolidYZZ, True)

                result.interYZLModule += GetNeedSubArea(curFace, listMergeSolidYZL, True)
                result.interYZQModule += GetNeedSubArea(curFace, listMergeSolidYZQ, True)
                result.interYZBModule += GetNeedSubArea(curFace, listMergeSolidYZB, True)
                result.interYZYTBModule += GetNeedSubArea(curFace, listMergeSolidYZYTB, True)
                result.interYZKTBModule += GetNeedSubArea(curFace, listMergeSolidYZKTB, True)
                result.interYZLTModule += GetNeedSubArea(curFace, listMergeSolidYZLT, True)
                result.interZDModule += GetNeedSubArea(curFace, listMergeSolidZD, True)
                result.interMTJModule += GetNeedSubArea(curFace, listMergeSolidMtj, True)
                result.interJSJModule += GetNeedSubArea(curFace, listMergeSolidJsj, True)
                result.interJCLModule += GetNeedSubArea(curFace, listMergeSolidJCL, True)
                result.interDLJCModule += GetNeedSubArea(curFace, listMergeSolidDLJC, True)
                result.interTXJCModule += GetNeedSubArea(curFace, listMergeSolidTXJC, True)
                result.interSBJCModule += GetNeedSubArea(curFace, listMergeSolidSBJC, True)
                result.interZMModule += GetNeedSubArea(curFace, listMergeSolidZM, True)
                result.interPoleModule += GetNeedSubArea(curFace, listMergeSolidPole, True)
                result.InterRFQPoleModule += GetNeedSubArea(curFace, listMergeSolidRFQPole, True)
                result.interHJDModule += GetNeedSubArea(curFace, listMergeSolidHJD, True)
                ' As in the planar pass, TWall1 and TWall2 both add to interTWallModule.
                result.interTWallModule += GetNeedSubArea(curFace, listMergeSolidTWall1, True)
                result.interTWallModule += GetNeedSubArea(curFace, listMergeSolidTWall2, True)
                ' Girder area on curved wall faces is added unconditionally, like the planar
                ' wall-face pass; isDedWallEndGirder matters only for end faces.
                result.interGirderModule += GetNeedSubArea(curFace, listMergeSolidGirder, True) '框架梁嵌入墙 2018.06.25
                result.InterRFQGirderModule += GetNeedSubArea(curFace, listMergeSolidRFQGirder, True)
                result.interBoardModule += GetNeedSubArea(curFace, listMergeSolidBoard, True)
                result.interMCDModule += GetNeedSubArea(curFace, listMergeSolidMCD, True)
                ' listMergeSolidStairs comes from colInterStairs and listMergeSolidStairsLanding
                ' from colInterStairsLanding, matching the planar mapping of codes 18 and 19.
                result.interStairsModule += GetNeedSubArea(curFace, listMergeSolidStairs, True)
                result.interStairsLandingModule += GetNeedSubArea(curFace, listMergeSolidStairsLanding, True)
                result.interYXModule += GetNeedSubArea(curFace, listMergeSolidYX, True)
                result.interTYTGModule += GetNeedSubArea(curFace, listMergeSolidTYTG, True)
                result.interLJYModule += GetNeedSubArea(curFace, listMergeSolidLJY, True)
                result.interLBModule += GetNeedSubArea(curFace, listMergeSolidLB, True)


            End If
        Next
        ' End faces are measured only when isAddEnd is set; otherwise colDtFace is never read and
        ' the totals cover wall faces only.
        If isAddEnd Then
            ' The end-face loop repeats the wall-face logic with the same face-type checks. It
            ' shares axisInfo, the coordinate locals and isNewPor with the pass above, and it
            ' differs mainly in how girder candidates and bookings are gated.
            For Each curFace As Face In colDtFace
                If TypeOf curFace Is PlanarFace Then
                    Dim isVertical As Boolean = False '是否与XY平面垂直
                    If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isVertical = True
                    End If

                    '得到墙UV坐标系的X轴、Y轴在XY平面上的投影——xDir、yDir
                    If True = CalcGeometry3D.GetRelativeCoordinate(curFace, xDir, yDir, origin, axisX, axisY, xyzRef) Then
                        axisInfo.axisX = xDir
                        axisInfo.axisY = yDir
                        axisInfo.originPt = origin
                        axisInfo.vectorX = axisX
                        axisInfo.vectorY = axisY
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        '将墙上面分解成AreaGraphy(数组）
                        Dim collAreaGraphy() As GraphicsWithHole = Nothing
                        If isVertical Then
                            CalcTransform.TransformFaceToAreaGraphy(curFace, collAreaGraphy)
                        Else
                            ' The frame overload reads the axisInfo just refilled for this end
                            ' face, not the values left by the last wall face.
                            CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, collAreaGraphy)
                        End If

                        If Not collAreaGraphy Is Nothing Then
                            For Each curAreaGraphy As GraphicsWithHole In collAreaGraphy

                                '该面的AreaGraphy的XY平面的外边框和内边框与各Solid的XY平面的外边框和内边框的交集的相对面积进行判断
                                Dim resListOverObj As List(Of BasicOverObjClass1) = Nothing
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZZ, listInterSolidYZZ, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZL, listInterSolidYZL, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZQ, listInterSolidYZQ, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZB, listInterSolidYZB, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZYTB, listInterSolidYZYTB, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZKTB, listInterSolidYZKTB, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYZLT, listInterSolidYZLT, axisInfo, 1, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidMtj, listInterSolidMtj, axisInfo, 2, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidDLJC, listInterSolidDLJC, axisInfo, 3, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidZD, listInterSolidZD, axisInfo, 4, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidJsj, listInterSolidJsj, axisInfo, 5, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidJCL, listInterSolidJCL, axisInfo, 6, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTXJC, listInterSolidTXJC, axisInfo, 7, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidSBJC, listInterSolidSBJC, axisInfo, 8, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidZM, listInterSolidZM, axisInfo, 9, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidPole, listInterSolidPole, axisInfo, 10, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidRFQPole, listInterSolidRFQPole, axisInfo, 11, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidHJD, listInterSolidHJD, axisInfo, 12, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTWall1, listInterSolidTWall1, axisInfo, 13, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTWall2, axisInfo, 13, resListOverObj) '幕墙类需特殊处理
                                ' On end faces girder candidates are gathered only when
                                ' isDedWallEndGirder is set, and from the …1 lists built without
                                ' deduction switches, so isDedParallel1 to 3 and isDedUnparallel
                                ' play no part here.
                                If isDedWallEndGirder Then
                                    GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidGirder1, axisInfo, 14, resListOverObj) '框架梁嵌入墙 2018.06.25
                                    GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidRFQGirder1, axisInfo, 15, resListOverObj)
                                End If
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidBoard, listInterSolidBoard, axisInfo, 16, resListOverObj)
                                ' Unlike the wall-face pass, MCD passes both its difference and
                                ' intersection lists here, and LB below does the same.
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidMCD, listInterSolidMCD, axisInfo, 17, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidStairsLanding, axisInfo, 18, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidStairs, axisInfo, 19, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidYX, axisInfo, 20, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidTYTG, axisInfo, 21, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidLJY, axisInfo, 22, resListOverObj)
                                GetAreaGraphyParam(curAreaGraphy, curFace, isVertical, listDiffSolidLB, listInterSolidLB, axisInfo, 23, resListOverObj)

                                ' As on wall faces, booking runs only when some category produced
                                ' a candidate for this region.
                                If Not resListOverObj Is Nothing AndAlso resListOverObj.Count <> 0 Then
                                    Dim curOverObj As New BasicOverObjClass1
                                    curOverObj.priority = 0
                                    curOverObj.obj = curAreaGraphy

                                    Dim resOverObj As List(Of BasicOverObjClass) = Nothing
                                    GetModuleOverObj(curOverObj, resListOverObj, resOverObj)
                                    If Not resOverObj Is Nothing AndAlso resOverObj.Count <> 0 Then
                                        For Each curOver As BasicOverObjClass In resOverObj
                                            ' The same division by 1,000,000 applies: a piece
                                            ' reporting 500,000 adds 0.5.
                                            Dim curArea As Double = curOver.obj.CalcArea / 1000 / 1000

                                            Dim curPriority As Integer = curOver.priority
                                            Select Case curPriority
                                                Case 1
                                                    '小模块
                                                    Dim compClass As String = MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(curOver.id)), PubModule.m_doc, "层级")
                                                    If compClass = "预留洞" Then
                                                        result.interYZZModule += curArea
                                                    ElseIf compClass = "预埋件" Then
                                                        result.interYZLModule += curArea
                                                    ElseIf compClass = "防雷引下线" OrElse compClass = "预留孔" Then
                                                        result.interYZQModule += curArea
                                                    ElseIf compClass = "预留洞节点" Then
                                                        result.interYZNEQModule += curArea
                                                    ElseIf compClass = "报警按钮及铃" Then
                                                        result.interYZBModule += curArea
                                                    ElseIf compClass = "预埋防雷用避雷针" Then
                                                        result.interYZYTBModule += curArea
                                                    ElseIf compClass = "电开口" Then
                                                        result.interYZKTBModule += curArea
                                                    ElseIf compClass = "预留孔洞模块" Then
                                                        result.interYZLTModule += curArea
                                                    End If
                                                Case 2
                                                    result.interMTJModule += curArea
                                                Case 3
                                                    result.interDLJCModule += curArea
                                                Case 4
                                                    result.interZDModule += curArea
                                                Case 5
                                                    result.interJSJModule += curArea
                                                Case 6
                                                    result.interJCLModule += curArea
                                                Case 7
                                                    result.interTXJCModule += curArea
                                                Case 8
                                                    result.interSBJCModule += curArea
                                                Case 9
                                                    result.interZMModule += curArea
                                                Case 10
                                                    result.interPoleModule += curArea
                                                Case 11
                                                    result.InterRFQPoleModule += curArea
                                                Case 12
                                                    result.interHJDModule += curArea
                                                Case 13
                                                    result.interTWallModule += curArea
                                                Case 14
                                                    ' Codes 14 and 15 are booked only under
                                                    ' isDedWallEndGirder, the same flag that guards the
                                                    ' girder candidate calls above.
                                                    If isDedWallEndGirder Then
                                                        result.interGirderModule += curArea '框架梁嵌入墙 2018.06.25
                                                    End If
                                                Case 15
                                                    If isDedWallEndGirder Then
                                                        result.InterRFQGirderModule += curArea
                                                    End If
                                                Case 16
                                                    result.interBoardModule += curArea
                                                Case 17
                                                    result.interMCDModule += curArea
                                                Case 18
                                                    result.interStairsModule += curArea
                                                Case 19
                                                    result.interStairsLandingModule += curArea
                                                Case 20
                                                    result.interYXModule += curArea
                                                Case 21
                                                    result.interTYTGModule += curArea
                                                Case 22
                                                    result.interLJYModule += curArea
                                                Case 23
                                                    result.interLBModule += curArea
                                            End Select

                                            ' The same keyed-add guard applies. Ids from end faces
                                            ' join the caller's collection, and an id already
                                            ' added during the wall-face pass is not added again.
                                            If Not col3DCheckId.Contains(curOver.id.ToString) Then
                                                col3DCheckId.Add(curOver.id, curOver.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                ElseIf TypeOf curFace Is CylindricalFace Then
                    ' If a curved wall face already built the merge lists, isNewPor is False and
                    ' this block is skipped; otherwise the first curved end face builds them for
                    ' all later ones.
                    If isNewPor Then
                        listMergeSolidYZZ = GetInterSolid(twallInterElem.colInterYZZ, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZL = GetInterSolid(twallInterElem.colInterYZL, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZQ = GetInterSolid(twallInterElem.colInterYZQ, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZB = GetInterSolid(twallInterElem.colInterYZB, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZYTB = GetInterSolid(twallInterElem.colInterYZYTB, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZKTB = GetInterSolid(twallInterElem.colInterYZKTB, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYZLT = GetInterSolid(twallInterElem.colInterYZLT, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidZD = GetInterSolid(twallInterElem.colInterZD, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidMtj = GetInterSolid(twallInterElem.colInterMTJ, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidJsj = GetInterSolid(twallInterElem.colInterJSJ, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidJCL = GetInterSolid(twallInterElem.colInterJCL, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidDLJC = GetInterSolid(twallInterElem.colInterDLJC, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidTXJC = GetInterSolid(twallInterElem.colInterTXJC, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidSBJC = GetInterSolid(twallInterElem.colInterSBJC, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidZM = GetInterSolid(twallInterElem.colInterZM, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidPole = GetInterSolid(twallInterElem.colInterPole, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidRFQPole = GetInterSolid(twallInterElem.listInterRFQPole, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidHJD = GetInterSolidHJD(twallInterElem.colInterHJD, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidTWall1 = GetInterSolid(twallInterElem.colInterTWall1, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidTWall2 = GetInterSolid(twallInterElem.colInterTWall2, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidGirder = GetInterSolid(twallInterElem.colInterGirder, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidRFQGirder = GetInterSolid(twallInterElem.listInterRFQGirder, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidBoard = GetInterSolid(twallInterElem.colInterBoard, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidMCD = GetInterSolid(twallInterElem.colInterMCD, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidStairs = GetInterSolid(twallInterElem.colInterStairs, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidStairsLanding = GetInterSolid(twallInterElem.colInterStairsLanding, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidYX = GetInterSolid(twallInterElem.colInterYX, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidTYTG = GetInterSolid(twallInterElem.colInterTYTG, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidLJY = GetInterSolid(twallInterElem.colInterLJY, curWallSolid, col3DCheckIdTemp, False)
                        listMergeSolidLB = GetInterSolid(twallInterElem.colInterLB, curWallSolid, col3DCheckIdTemp, False)
                        isNewPor = False
                    End If
                    ' Same per-category direct measurement as for curved wall faces; girder
                    ' solids count on curved end faces only when isDedWallEndGirder is set.
                    result.interYZZModule += GetNeedSubArea(curFace, listMergeSolidYZZ, True)
                    result.interYZLModule += GetNeedSubArea(curFace, listMergeSolidYZL, True)
                    result.interYZQModule += GetNeedSubArea(curFace, listMergeSolidYZQ, True)
                    result.interYZBModule += GetNeedSubArea(curFace, listMergeSolidYZB, True)
                    result.interYZYTBModule += GetNeedSubArea(curFace, listMergeSolidYZYTB, True)
                    result.interYZKTBModule += GetNeedSubArea(curFace, listMergeSolidYZKTB, True)
                    result.interYZLTModule += GetNeedSubArea(curFace, listMergeSolidYZLT, True)
                    result.interZDModule += GetNeedSubArea(curFace, listMergeSolidZD, True)
                    result.interMTJModule += GetNeedSubArea(curFace, listMergeSolidMtj, True)
                    result.interJSJModule += GetNeedSubArea(curFace, listMergeSolidJsj, True)
                    result.interJCLModule += GetNeedSubArea(curFace, listMergeSolidJCL, True)
                    result.interDLJCModule += GetNeedSubArea(curFace, listMergeSolidDLJC, True)
                    result.interTXJCModule += GetNeedSubArea(curFace, listMergeSolidTXJC, True)
                    result.interSBJCModule += GetNeedSubArea(curFace, listMergeSolidSBJC, True)
                    result.interZMModule += GetNeedSubArea(curFace, listMergeSolidZM, True)
                    result.interPoleModule += GetNeedSubArea(curFace, listMergeSolidPole, True)
                    result.InterRFQPoleModule += GetNeedSubArea(curFace, listMergeSolidRFQPole, True)
                    result.interHJDModule += GetNeedSubArea(curFace, listMergeSolidHJD, True)
                    result.interTWallModule += GetNeedSubArea(curFace, listMergeSolidTWall1, True)
                    result.interTWallModule += GetNeedSubArea(curFace, listMergeSolidTWall2, True)
                    If isDedWallEndGirder Then
                        result.interGirderModule += GetNeedSubArea(curFace, listMergeSolidGirder, True) '框架梁嵌入墙 2018.06.25
                        result.InterRFQGirderModule += GetNeedSubArea(curFace, listMergeSolidRFQGirder, True)
                    End If
                    ' The remaining categories are measured and added exactly as on curved wall
                    ' faces, including both TWall lists going to interTWallModule.
                    result.interBoardModule += GetNeedSubArea(curFace, listMergeSolidBoard, True)
                    result.interMCDModule += GetNeedSubArea(curFace, listMergeSolidMCD, True)
                    result.interStairsModule += GetNeedSubArea(curFace, listMergeSolidStairs, True)
                    result.interStairsLandingModule += GetNeedSubArea(curFace, listMergeSolidStairsLanding, True)
                    result.interYXModule += GetNeedSubArea(curFace, listMergeSolidYX, True)
                    result.interTYTGModule += GetNeedSubArea(curFace, listMergeSolidTYTG, True)
                    result.interLJYModule += GetNeedSubArea(curFace, listMergeSolidLJY, True)
                    result.interLBModule += GetNeedSubArea(curFace, listMergeSolidLB, True)


                End If
            Next
        End If
        '错误识别信息
        AddErrorInfo(curEle, col3DCheckIdTemp, calcItem)

        ' By this point AddErrorInfo has received the scratch ids, and the caller's col3DCheckId
        ' already holds, through the ByRef parameter, the id of every component that was booked on
        ' a planar face.
        Return result
    End Function
#End Region

 End Class
