' Works out, for one girder element, how much of its formwork faces each category of intersecting
' element covers, and how much opening-face area is left once covered parts are taken away. The
' girder solid is intersected once per category to build difference and inner lists, which two
' face loops then read: one over mould faces, one over opening faces. Planar faces become 2-D
' shapes whose covered pieces are booked by a priority number. Non-planar faces use solid
' intersections that are built once and shared by both loops. All intersection helpers write into
' one id collection, which AddErrorInfo reads last.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CptLib
Imports CptLib.CalcTransform
Imports CptLib.DataTypeClass
Imports CptLib.DBOpration
Imports CptLib.ModulePublic
Imports CptLib.TypeDefine
Imports ElevationLib
Imports RevitLib

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "梁模块化按实体包含计算"

    ''' <param name="isDedParallel1">是否减去一度相交的墙体（垂直）</param>
    ''' <param name="isDedParallel2">是否减去二度相交的墙体（垂直）</param>
    ''' <param name="isDedParallel3">是否减去三度相交的墙体（垂直）</param>
    ''' <param name="isDedUnparallel">是否减去相交的异型墙体（垂直）</param>
    ''' <param name="girderInterElem">存储梁相交的构件的类</param>
    ''' <remarks></remarks>
    Private Function GetPolygonGirderIntersectMouldArea2(ByVal curEle As Element,
                                              ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean,
                                              ByVal isAddDt As Boolean,
                                              ByVal mouldFace As Collection,
                                              ByVal dtFace As Collection,
                                              ByVal girderInterElem As GirderModuleInterElem,
                                              ByVal isAddBottom As Boolean, ByVal bottomFace As FACE,
                                              ByRef DtArea As Double,
                                              ByRef col3DCheckId As Collection, ByVal calcItem As String) As GirderModuleInfo

        ' Returns one deducted formwork area per category of intersecting element, in m². DtArea
        ' grows by the gross opening-face area and shrinks by the parts of it that the same
        ' elements cover, in mm². col3DCheckId ends up holding every element that covered some
        ' area, keyed by its id string.
        Dim girderModuleInfo As New GirderModuleInfo


        ' An empty or missing face set returns all-zero totals before col3DCheckId is replaced and
        ' before AddErrorInfo runs. In that case the caller's col3DCheckId and DtArea stay as
        ' passed.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then Return girderModuleInfo

        '将梁和梁相关的构件添加到一个集合中，方便求一个构件和梁的相交
        col3DCheckId = New Collection
        ' The girder solid is built once and intersected with every category below.
        Dim girderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
        ' Every intersection helper receives this collection, and AddErrorInfo reads it at the
        ' end.
        Dim allcolEleUseId As New Collection


#Region "梁相交求差值"

        '-------------先剪掉八种找坡方式的砼--------------------------

        Dim solidListYZZ As New List(Of CptLib.SolidInfo)
        ' GetInterAndDiffSolidYZZ fills these two lists. On planar mould faces, diffListYZZ is
        ' passed as the cover list and fillListYZZ takes the inner-list slot of GetAreaGraphyParam
        ' at priority 1. The opening pass reads only diffListYZZ.
        Dim fillListYZZ As New List(Of CptLib.SolidInfo)
        Dim diffListYZZ As New List(Of CptLib.SolidInfo)
        ' The planar path reads the fill and diff lists built here. The solidList and inter*List
        ' variables declared beside them are filled only when a non-planar face is met.
        GetInterAndDiffSolidYZZ(girderSolid, girderInterElem.colInterYZZ, fillListYZZ, diffListYZZ, allcolEleUseId, False)


        '查询是否有异型结构留洞
        Dim solidListYZL As New List(Of CptLib.SolidInfo)
        ' The same pattern repeats here for the YZL category. Its fill and diff lists feed
        ' priority 1, and the class-name lookup under Case 1 sends its area to interYZLModule.
        Dim fillListYZL As New List(Of CptLib.SolidInfo)
        Dim diffListYZL As New List(Of CptLib.SolidInfo)
        ' Which total a cover ends up in is decided later, by the priority number handed to
        ' GetAreaGraphyParam and by the Select Case. The variable names here play no part in that
        ' choice.
        GetInterAndDiffSolidYZL(girderSolid, girderInterElem.colInterYZL, fillListYZL, diffListYZL, allcolEleUseId, False)

        '查询有无异型降板
        Dim solidListYZQ As New List(Of CptLib.SolidInfo)
        Dim fillListYZQ As New List(Of CptLib.SolidInfo)
        Dim diffListYZQ As New List(Of CptLib.SolidInfo)
        ' The YZQ covers also go in at priority 1. Case 1 books them into interYZQModule when the
        ' element's class name is YZQModule or YZNEQModule.
        GetInterAndDiffSolidYZQ(girderSolid, girderInterElem.colInterYZQ, fillListYZQ, diffListYZQ, allcolEleUseId, False)


        '求梁和其它构件相交体积，并获取相交构件的Id 
        '（异型坡度变截面梁）
        Dim interYZBList As New List(Of CptLib.SolidInfo)
        Dim interYZBInList As New List(Of CptLib.SolidInfo)
        Dim diffListYZB As New List(Of CptLib.SolidInfo)
        ' From this category on, the inner list carries an "In" suffix instead of "fill", but it
        ' fills the same argument slot. interYZBList stays empty on planar faces, because only the
        ' non-planar branch assigns it, from GetInterSolidYZB.
        GetInterAndDiffSolidYZB(girderSolid, girderInterElem.colInterYZB, interYZBInList, diffListYZB, allcolEleUseId, False)

        '（异型坡度变截面盈托板）
        Dim interYZYTBList As New List(Of CptLib.SolidInfo)
        Dim interYZYTBInList As New List(Of CptLib.SolidInfo)
        Dim diffListYZYTB As New List(Of CptLib.SolidInfo)
        ' This category has its own dedicated helper. Its covers go in at priority 1, and the
        ' class name YZYTBModule picks interYZYTBModule.
        GetInterAndDiffSolidYZYTB(girderSolid, girderInterElem.colInterYZYTB, interYZYTBInList, diffListYZYTB, allcolEleUseId, False)

        '（异型坡度变截面客梯板）
        Dim interYZKTBList As New List(Of CptLib.SolidInfo)
        Dim interYZKTBInList As New List(Of CptLib.SolidInfo)
        Dim diffListYZKTB As New List(Of CptLib.SolidInfo)
        ' This category has its own dedicated helper too. Its area reaches interYZKTBModule
        ' through the priority-1 class-name lookup.
        GetInterAndDiffSolidYZKTB(girderSolid, girderInterElem.colInterYZKTB, interYZKTBInList, diffListYZKTB, allcolEleUseId, False)


        '（异型坡度连体型楼梯板-和梯段一样）
        Dim interYZLTList As New List(Of CptLib.SolidInfo)
        Dim interYZLTInList As New List(Of CptLib.SolidInfo)
        Dim diffListYZLT As New List(Of CptLib.SolidInfo)
        ' The YZLT category uses the generic GetInterAndDiffSolid instead of a dedicated helper.
        ' Its covers still go in at priority 1 and are told apart by the class name YZLTModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYZLT, interYZLTInList, diffListYZLT, allcolEleUseId, False)

        ' (梯段）
        Dim interMTJList As New List(Of CptLib.SolidInfo)
        Dim interMTJInList As New List(Of CptLib.SolidInfo)
        Dim diffListMTJ As New List(Of CptLib.SolidInfo)
        ' GetInterSolid fills the same two output lists that the GetInterAndDiffSolid helpers
        ' fill. This category's covers use priority 2, so they are booked into interMTJModule.
        GetInterSolid(girderSolid, girderInterElem.colInterMTJ, interMTJInList, diffListMTJ, allcolEleUseId, False)
        ' (楼梯踏步)
        Dim interDLJCList As New List(Of CptLib.SolidInfo)
        Dim interDLJCInList As New List(Of CptLib.SolidInfo)
        Dim diffListDLJC As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 3, which Case 3 adds to interDLJCModule.
        GetInterSolid(girderSolid, girderInterElem.colInterDLJC, interDLJCInList, diffListDLJC, allcolEleUseId, False)

        ' (栏杆扶手)
        Dim interJSJList As New List(Of CptLib.SolidInfo)
        Dim interJSJInList As New List(Of CptLib.SolidInfo)
        Dim diffListJSJ As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 4, which Case 4 adds to interJSJModule.
        GetInterSolid(girderSolid, girderInterElem.colInterJSJ, interJSJInList, diffListJSJ, allcolEleUseId, False)

        ' (中坡砼)
        Dim interJCLList As New List(Of CptLib.SolidInfo)
        Dim interJCLInList As New List(Of CptLib.SolidInfo)
        Dim diffListJCL As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 5, which Case 5 adds to interJCLModule.
        GetInterSolid(girderSolid, girderInterElem.colInterJCL, interJCLInList, diffListJCL, allcolEleUseId, False)

        ' (踢脚线)
        Dim interTJXList As New List(Of CptLib.SolidInfo)
        Dim interTJXInList As New List(Of CptLib.SolidInfo)
        Dim diffListTJX As New List(Of CptLib.SolidInfo)
        ' The source collection is colInterTXJC while the local lists are named TJX. Both name the
        ' same category, which uses priority 6 and ends up in interTXJCModule.
        GetInterSolid(girderSolid, girderInterElem.colInterTXJC, interTJXInList, diffListTJX, allcolEleUseId, False)

        ' (散水踢脚)
        Dim interSBJCList As New List(Of CptLib.SolidInfo)
        Dim interSBJCInList As New List(Of CptLib.SolidInfo)
        Dim diffListSBJC As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 7, which Case 7 adds to interSBJCModule.
        GetInterSolid(girderSolid, girderInterElem.colInterSBJC, interSBJCInList, diffListSBJC, allcolEleUseId, False)

        ' (装饰面)
        Dim interZMList As New List(Of CptLib.SolidInfo)
        Dim interZMInList As New List(Of CptLib.SolidInfo)
        Dim diffListZM As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 8, which Case 8 adds to interZMModule.
        GetInterSolid(girderSolid, girderInterElem.colInterZM, interZMInList, diffListZM, allcolEleUseId, False)

        ' (柱墩)
        Dim interPoleList As New List(Of CptLib.SolidInfo)
        Dim interPoleInList As New List(Of CptLib.SolidInfo)
        Dim diffListPole As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 9, which Case 9 adds to interPoleModule.
        GetInterSolid(girderSolid, girderInterElem.colInterPole, interPoleInList, diffListPole, allcolEleUseId, False)
        ' (后加砼)
        Dim interHJDList As New List(Of CptLib.SolidInfo)
        Dim interHJDInList As New List(Of CptLib.SolidInfo)
        Dim diffListHJD As New List(Of CptLib.SolidInfo)
        ' This category has its own helper, GetInterSolidHJD, both here and in the non-planar
        ' branch. Its covers use priority 10 and land in interHJDModule.
        GetInterSolidHJD(girderSolid, girderInterElem.colInterHJD, interHJDInList, diffListHJD, allcolEleUseId, False)

        ' (梁和墙相交)
        Dim interWallList As New List(Of CptLib.SolidInfo)
        Dim interWallInList As New List(Of CptLib.SolidInfo)
        ' The wall lists built here feed priority 11 and interTWallModule. They are the only lists
        ' whose contents depend on the isDedParallel flags.
        Dim diffListWall As New List(Of CptLib.SolidInfo)
        ' Only the wall category takes the four isDedParallel flags at this stage.
        GetInterAndDiffSolid1(girderSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, girderInterElem.colInterTWall, interWallInList, diffListWall, allcolEleUseId, False)

        ' (梁和梁相交)
        Dim interGirderList As New List(Of CptLib.SolidInfo)
        Dim interGirderInList As New List(Of CptLib.SolidInfo)
        Dim diffListGirder1 As New List(Of CptLib.SolidInfo)
        ' The colInterGirder1 set keeps its inner list and uses priority 12 on planar mould faces.
        GetInterSolid(girderSolid, girderInterElem.colInterGirder1, interGirderInList, diffListGirder1, allcolEleUseId, False)

        '添梁相交求差值-创新版（被梁梁相交）
        Dim interGirder As New List(Of CptLib.SolidInfo)            '梁
        Dim interGirderIn As New List(Of CptLib.SolidInfo)          '梁-内部相交
        Dim diffListGirder2 As New List(Of CptLib.SolidInfo)
        ' The colInterGirder2 set is intersected with GetInterAndDiffSolid. Its diff list later
        ' shares priority 12 with the first girder set.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterGirder2, interGirderIn, diffListGirder2, allcolEleUseId, False)

        '梁相交求差值-创新版（楼板被梁相交）
        Dim interBoard As New List(Of CptLib.SolidInfo)             '板
        Dim interBoardIn As New List(Of CptLib.SolidInfo)           '板-内部相交
        Dim diffListBoard As New List(Of CptLib.SolidInfo)
        ' The board lists feed priority 13, which Case 13 adds to interBoardModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterBoard, interBoardIn, diffListBoard, allcolEleUseId, False)

        Dim interTYTG As New List(Of CptLib.SolidInfo)
        Dim interTYTGIn As New List(Of CptLib.SolidInfo)
        Dim diffListTYTG As New List(Of CptLib.SolidInfo)
        ' The TYTG lists feed priority 14, which Case 14 adds to interTYTGModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterTYTG, interTYTGIn, diffListTYTG, allcolEleUseId, False)


        '【屋面】
        '异型找坡保温层-YX
        Dim interYZBList_YX As New List(Of CptLib.SolidInfo)
        Dim interYZBInList_YX As New List(Of CptLib.SolidInfo)
        Dim diffListYX As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 15, which Case 15 adds to interYXModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYX, interYZBInList_YX, diffListYX, allcolEleUseId, False)

        '异型找坡盈托板-YP
        Dim interYZYTBList_YP As New List(Of CptLib.SolidInfo)
        Dim interYZYTBInList_YP As New List(Of CptLib.SolidInfo)
        Dim diffListYP As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 16, which Case 16 adds to interYPModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYP, interYZYTBInList_YP, diffListYP, allcolEleUseId, False)

        '漏斗、集水坑-LJY
        Dim interYZBList_LJY As New List(Of CptLib.SolidInfo)
        Dim interYZBInList_LJY As New List(Of CptLib.SolidInfo)
        Dim diffListLJY As New List(Of CptLib.SolidInfo)
        ' These lists feed priority 17, which Case 17 adds to interLJYModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterLJY, interYZBInList_LJY, diffListLJY, allcolEleUseId, False)

        '-------------获取所有楼梯产生的相交体-------------------------
        Dim interStairsList As New List(Of CptLib.SolidInfo)             '梯段
        Dim interStairsInList As New List(Of CptLib.SolidInfo)
        Dim diffListStairs As New List(Of CptLib.SolidInfo)

        ' Stairs have their own helper, GetInterAndDiffSolidStair, for the planar lists. The
        ' non-planar branch uses plain GetInterSolid on the same collection. The covers use
        ' priority 18 and land in interStairsModule.
        GetInterAndDiffSolidStair(girderSolid, girderInterElem.colInterStairs, interStairsInList, diffListStairs, allcolEleUseId, False)


        '-------------获取所有平台、休息板产生的相交体-------------------------
        Dim interLandingList As New List(Of CptLib.SolidInfo)
        Dim interLandingInList As New List(Of CptLib.SolidInfo)
        Dim diffListLanding As New List(Of CptLib.SolidInfo)

        ' The landing lists feed priority 19, the highest number the Select Case knows, and land
        ' in interStairsLandingModule.
        GetInterAndDiffSolid(girderSolid, girderInterElem.colInterStairsLanding, interLandingInList, diffListLanding, allcolEleUseId, False)


#End Region


        ' GetRelativeCoordinate writes these for each face, and they are then copied into the one
        ' axisInfo shared by both loops.
        Dim interLeft As Autodesk.Revit.DB.Line = Nothing
        ' These locals live across all faces in both loops. They are copied into axisInfo only
        ' when GetRelativeCoordinate reports success, so values from a failed call are never used
        ' to convert a face.
        Dim interRight As Autodesk.Revit.DB.Line = Nothing
        Dim interOrigin As DB.XYZ = Nothing
        Dim interVecterX As DB.XYZ = Nothing
        Dim interVectorY As DB.XYZ = Nothing
        ' yRef and xRef are never changed in this method, so axisInfo always receives 0 for both.
        Dim yRef As Double = 0
        Dim xRef As Double = 0
        ' Every call to GetRelativeCoordinate is given xyzRef, which starts as
        ' ModelSpaceLeftBottom.
        Dim xyzRef As String = ModelSpaceLeftBottom '模型空间左下
        ' The same axisInfo instance is passed to the face transform and to every
        ' GetAreaGraphyParam call for that face. The face shape and its covers are therefore
        ' expressed in the same 2-D frame.
        Dim axisInfo As New MTJClass.AxisInformation

        '求相交面积
        Dim isLoopColInterWall As Boolean = True
        ' The mould loop only adds to girderModuleInfo totals and col3DCheckId, and it never
        ' touches DtArea. Items are read from a VB Collection into a FACE variable, so each item
        ' must be a FACE or the cast fails.
        For Each mfface As FACE In mouldFace
            Dim isLongMould As Boolean = False
            ' A normal whose Z is within PRECISION of +1 or -1 marks a horizontal face. The normal
            ' is sampled at the mid-parameter point, and isLongMould is read only in the planar
            ' branch.
            If Math.Abs(mfface.ComputeNormal(New UV(0.5, 0.5)).Z - 1.0) < CalcTransform.PRECISION OrElse Math.Abs(mfface.ComputeNormal(New UV(0.5, 0.5)).Z - -1.0) < CalcTransform.PRECISION Then
                ' For example, a top face with normal (0,0,1) gives |1 − 1| = 0, below PRECISION,
                ' so isLongMould is True. A side face with normal (1,0,0) gives |0 − 1| = 1 and |0
                ' + 1| = 1, so it stays False.
                isLongMould = True
            End If

            ' The bottom face is skipped unless isAddBottom is set. Faces are compared with Equals
            ' against bottomFace.
            If isAddBottom OrElse Not mfface.Equals(bottomFace) Then
                '获取相对坐标系1


                If TypeOf (mfface) Is PlanarFace Then
                    ' xyzRef selects the reference corner used to build the relative axes. It is
                    ' passed unchanged for every face.
                    Dim isSucceed As Boolean = CalcGeometry3D.GetRelativeCoordinate(mfface, interLeft, interRight, interOrigin, interVecterX, interVectorY, xyzRef)

                    ' If the relative axes are not found, the face is skipped and deducts nothing.
                    If isSucceed Then
                        ' Every field is overwritten for each face, so nothing carries over from
                        ' the previous face.
                        axisInfo.axisX = interLeft
                        axisInfo.axisY = interRight
                        axisInfo.originPt = interOrigin
                        axisInfo.vectorX = interVecterX
                        axisInfo.vectorY = interVectorY
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef

                        '把几何数据转换到二维坐标系
                        Dim height2dGraphs() As CptLib.GraphicsWithHole = Nothing

                        If isLongMould Then
                            ' Horizontal faces are converted without axisInfo. All other faces use
                            ' the relative axes set above.
                            CalcTransform.TransformFaceToAreaGraphy(mfface, height2dGraphs)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(mfface, axisInfo, height2dGraphs)
                        End If


                        ' This moves on to the next face, not the next shape.
                        If height2dGraphs Is Nothing Then Continue For
                        ' One face can yield several 2-D shapes, each possibly with holes. Each
                        ' shape gets its own filterList, so covers gathered for one shape never
                        ' reduce another.
                        For Each height2dGraph As CptLib.GraphicsWithHole In height2dGraphs


                            '获取构件覆盖体信息
                            Dim filterList As List(Of CptLib.BasicOverObjClass1) = Nothing

                            '描述构件相交的优先级和描述
                            '优先梁相交最高，相交的构件为中坡砼  
                            '梁-构件相交 1
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZZ, fillListYZZ, axisInfo, 1, filterList)
                            ' All seven odd-shaped categories share priority 1. Only the
                            ' class-name lookup under Case 1 tells them apart.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZL, fillListYZL, axisInfo, 1, filterList)
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZQ, fillListYZQ, axisInfo, 1, filterList)
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZB, interYZBInList, axisInfo, 1, filterList)
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZYTB, interYZYTBInList, axisInfo, 1, filterList)
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZKTB, interYZKTBInList, axisInfo, 1, filterList)
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYZLT, interYZLTInList, axisInfo, 1, filterList)
                            ' From here on, each category has its own priority, from 2 to 19. That
                            ' number alone picks the total in the Select Case below.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListMTJ, interMTJInList, axisInfo, 2, filterList)   '构件 2
                            ' filterList starts as Nothing and is handed to every call in turn.
                            ' After the last call it is tested for Nothing or empty, so a shape
                            ' with no covers from any category is skipped.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListDLJC, interDLJCInList, axisInfo, 3, filterList)   '构件 3
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListJSJ, interJSJInList, axisInfo, 4, filterList)   '构件 4
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListJCL, interJCLInList, axisInfo, 5, filterList)   '构件 5
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListTJX, interTJXInList, axisInfo, 6, filterList)   '构件 6
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListSBJC, interSBJCInList, axisInfo, 7, filterList) '构件7
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListZM, interZMInList, axisInfo, 8, filterList)       '构件8
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListPole, interPoleInList, axisInfo, 9, filterList)  '构件9
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListHJD, interHJDInList, axisInfo, 10, filterList)   '构件10
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListWall, interWallInList, axisInfo, 11, filterList)    '构件11
                            ' The first girder set is passed with its inner list, while the second
                            ' set below is passed without one.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListGirder1, interGirderInList, axisInfo, 12, filterList) '构件12
                            ' This overload takes no inner-intersection list. It reuses priority
                            ' 12, so both girder sets land in interGirderModule.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListGirder2, axisInfo, 12, filterList)

                            ' Boards keep their inner list here. In the opening pass only their
                            ' diff list is used.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListBoard, interBoardIn, axisInfo, 13, filterList) '构件13
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListTYTG, interTYTGIn, axisInfo, 14, filterList) '构件14

                            ' Priorities 15 to 19 are passed in the same order as the lists were
                            ' built above, and Cases 15 to 19 mirror them one for one.
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYX, interYZBInList_YX, axisInfo, 15, filterList)   '构件15
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListYP, interYZYTBInList_YP, axisInfo, 16, filterList)   '构件16
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListLJY, interYZBInList_LJY, axisInfo, 17, filterList)   '构件17
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListStairs, interStairsInList, axisInfo, 18, filterList)   '构件18
                            GetAreaGraphyParam(height2dGraph, mfface, isLongMould, diffListLanding, interLandingInList, axisInfo, 19, filterList)   '构件19

                            '如果不存在相交体则不添加了
                            If filterList Is Nothing OrElse filterList.Count = 0 Then Continue For

                            ' The face shape is wrapped as a priority-0 object and passed to
                            ' GetModuleOverObj with all collected covers. Each returned piece
                            ' carries the id and priority used below.
                            Dim tmpOverObj As New CptLib.BasicOverObjClass1
                            ' Priority 0 lies outside the category numbers 1 to 19, so a piece
                            ' carrying it would match no Case below and book nothing.
                            tmpOverObj.priority = 0
                            tmpOverObj.obj = height2dGraph

                            '获取当前的相交体覆盖的对象有哪些
                            Dim mouldOverLst As List(Of CptLib.BasicOverObjClass) = Nothing
                            ' mouldOverLst goes in as Nothing and is read after the call. The
                            ' check below treats a Nothing result and an empty one the same way.
                            GetModuleOverObj(tmpOverObj, filterList, mouldOverLst)

                            ' If GetModuleOverObj returns no covered pieces, nothing is deducted
                            ' for this shape.
                            If mouldOverLst Is Nothing OrElse mouldOverLst.Count = 0 Then Continue For

                            ' Each covered piece adds its area to exactly one total, or to none if
                            ' its priority or class name matches no branch.
                            For Each mouldOverObj As CptLib.BasicOverObjClass In mouldOverLst
                                '添加到构件的工程量中
                                Dim area As Double = mouldOverObj.obj.CalcArea / 1000.0 / 1000.0
                                ' For example, a covered piece of 500 mm by 500 mm has CalcArea
                                ' 250,000, so area = 250000 / 1000 / 1000 = 0.25 m². With priority
                                ' 11, that 0.25 is added to interTWallModule.
                                Dim priority = mouldOverObj.priority
                                ' The case numbers must match the priorities passed to
                                ' GetAreaGraphyParam above. There is no Case Else, so a priority
                                ' outside 1 to 19 books nothing, and a changed number books the
                                ' area under a different total.
                                Select Case priority
                                    ' Priority 1 is shared by seven categories, so the element is
                                    ' looked up in PubModule.m_doc by mouldOverObj.id and its
                                    ' class name picks the total. A class name matching none of
                                    ' the listed names adds nothing.
                                    Case 1
                                        ' 梁-构件相交
                                        Dim compName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(mouldOverObj.id)), PubModule.m_doc, "")
                                        If compName = GlobalClassName.YZLModule Then
                                            girderModuleInfo.interYZLModule += area
                                        ElseIf compName = GlobalClassName.YZQModule OrElse compName = GlobalClassName.YZNEQModule Then
                                            girderModuleInfo.interYZQModule += area
                                        ElseIf compName = GlobalClassName.YZNEQModule Then
                                            girderModuleInfo.interYZNEQModule += area
                                        ElseIf compName = GlobalClassName.YZBModule Then
                                            girderModuleInfo.interYZBModule += area
                                        ElseIf compName = GlobalClassName.YZYTBModule Then
                                            girderModuleInfo.interYZYTBModule += area
                                        ElseIf compName = GlobalClassName.YZKTBModule Then
                                            girderModuleInfo.interYZKTBModule += area
                                        ElseIf compName = GlobalClassName.YZZModule Then
                                            girderModuleInfo.interYZZModule += area
                                        ElseIf compName = GlobalClassName.YZLTModule Then
                                            girderModuleInfo.interYZLTModule += area
                                        End If
                                    ' From Case 2 on, each priority maps straight to one total,
                                    ' with no element lookup.
                                    Case 2 ' 梁-梯段
                                        girderModuleInfo.interMTJModule += area
                                    Case 3 ' 梁-楼梯踏步
                                        girderModuleInfo.interDLJCModule += area
                                    Case 4 ' 梁-扶手栏杆
                                        girderModuleInfo.interJSJModule += area
                                    Case 5 ' 梁-中坡砼
                                        girderModuleInfo.interJCLModule += area
                                    Case 6 ' 梁-踢脚线
                                        girderModuleInfo.interTXJCModule += area
                                    Case 7 ' 梁-散水踢脚
                                        girderModuleInfo.interSBJCModule += area
                                    Case 8 ' 梁-装饰面
                                        girderModuleInfo.interZMModule += area
                                    Case 9 ' 梁-柱墩
                                        girderModuleInfo.interPoleModule += area
                                    Case 10 ' 梁-后加砼
                                        girderModuleInfo.interHJDModule += area
                                    Case 11 ' 梁墙相交
                                        girderModuleInfo.interTWallModule += area
                                    Case 12 ' 梁-梁
                                        girderModuleInfo.interGirderModule += area
                                    Case 13 ' 梁-板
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

                                ' col3DCheckId is keyed by the id string, and VB Collection.Add
                                ' throws on a duplicate key. The same element can cover several
                                ' faces or shapes, so the key is checked first.
                                If Not col3DCheckId.Contains(mouldOverObj.id.ToString) Then
                                    ' The item stored is the id value and the key is its string
                                    ' form. Contains therefore matches ids by string, whichever
                                    ' loop added them first.
                                    col3DCheckId.Add(mouldOverObj.id, mouldOverObj.id.ToString)
                                End If
                            Next

                        Next
                    End If
                Else
                    ' The non-planar solids are built for the first non-planar face met in either
                    ' loop. After that the flag is cleared, so every later face, opening faces
                    ' included, reuses these lists instead of intersecting again.
                    If isLoopColInterWall Then
                        ' Each call here returns a new list that replaces the one declared at the
                        ' top. When every face is planar, these lists are never assigned and stay
                        ' empty.
                        solidListYZZ = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, allcolEleUseId, False)
                        solidListYZL = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, allcolEleUseId, False)
                        solidListYZQ = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, allcolEleUseId, False)
                        interYZBList = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, allcolEleUseId, False)
                        interYZYTBList = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, allcolEleUseId, False)
                        interYZKTBList = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, allcolEleUseId, False)
                        interYZLTList = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, allcolEleUseId, False)
                        interMTJList = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, allcolEleUseId, False)
                        interDLJCList = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, allcolEleUseId, False)
                        interJSJList = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, allcolEleUseId, False)
                        interJCLList = GetInterSolid(girderInterElem.colInterJCL, girderSolid, allcolEleUseId, False)
                        interTJXList = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, allcolEleUseId, False)
                        interSBJCList = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, allcolEleUseId, False)
                        interZMList = GetInterSolid(girderInterElem.colInterZM, girderSolid, allcolEleUseId, False)
                        interPoleList = GetInterSolid(girderInterElem.colInterPole, girderSolid, allcolEleUseId, False)
                        interHJDList = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, allcolEleUseId, False)
                        ' On non-planar faces the wall list comes from plain GetInterSolid on
                        ' colInterTWall. isDedParallel1 to 3 and isDedUnparallel, used only by
                        ' GetInterAndDiffSolid1, have no effect on these faces.
                        interWallList = GetInterSolid(girderInterElem.colInterTWall, girderSolid, allcolEleUseId, False)
                        interGirderList = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, allcolEleUseId, False)
                        interGirder = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, allcolEleUseId, False)
                        interBoard = GetInterSolid(girderInterElem.colInterBoard, girderSolid, allcolEleUseId, False)
                        interTYTG = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, allcolEleUseId, False)
                        interYZBList_YX = GetInterSolid(girderInterElem.colInterYX, girderSolid, allcolEleUseId, False)
                        interYZYTBList_YP = GetInterSolid(girderInterElem.colInterYP, girderSolid, allcolEleUseId, False)
                        interYZBList_LJY = GetInterSolid(girderInterElem.colInterLJY, girderSolid, allcolEleUseId, False)
                        interStairsList = GetInterSolid(girderInterElem.colInterStairs, girderSolid, allcolEleUseId, False)
                        interLandingList = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, allcolEleUseId, False)
                        ' The flag is cleared so that later non-planar faces in this loop and in
                        ' the opening loop reuse these lists.
                        isLoopColInterWall = False
                    End If

                    ' Per-face areas from the solid intersections are added straight into the m²
                    ' totals. Both girder lists feed interGirderModule.
                    girderModuleInfo.interYZZModule += GetNeedSubArea(mfface, solidListYZZ, True)
                    girderModuleInfo.interYZLModule += GetNeedSubArea(mfface, solidListYZL, True)
                    ' No priority or class-name lookup is used on non-planar faces. Each list is
                    ' added straight to its own total, so the YZQ list's share always goes to
                    ' interYZQModule.
                    girderModuleInfo.interYZQModule += GetNeedSubArea(mfface, solidListYZQ, True)
                    girderModuleInfo.interYZBModule += GetNeedSubArea(mfface, interYZBList, True)
                    girderModuleInfo.interYZYTBModule += GetNeedSubArea(mfface, interYZYTBList, True)
                    girderModuleInfo.interYZKTBModule += GetNeedSubArea(mfface, interYZKTBList, True)
                    girderModuleInfo.interYZLTModule += GetNeedSubArea(mfface, interYZLTList, True)
                    ' Elements found by this solid path are not added to col3DCheckId. Only
                    ' covered pieces from the planar path add ids there.
                    girderModuleInfo.interMTJModule += GetNeedSubArea(mfface, interMTJList, True)
                    girderModuleInfo.interDLJCModule += GetNeedSubArea(mfface, interDLJCList, True)
                    girderModuleInfo.interJSJModule += GetNeedSubArea(mfface, interJSJList, True)
                    girderModuleInfo.interJCLModule += GetNeedSubArea(mfface, interJCLList, True)
                    girderModuleInfo.interTXJCModule += GetNeedSubArea(mfface, interTJXList, True)
                    girderModuleInfo.interSBJCModule += GetNeedSubArea(mfface, interSBJCList, True)
                    girderModuleInfo.interZMModule += GetNeedSubArea(mfface, interZMList, True)
                    girderModuleInfo.interPoleModule += GetNeedSubArea(mfface, interPoleList, True)
                    girderModuleInfo.interHJDModule += GetNeedSubArea(mfface, interHJDList, True)
                    girderModuleInfo.interTWallModule += GetNeedSubArea(mfface, interWallList, True)
                    girderModuleInfo.interGirderModule += GetNeedSubArea(mfface, interGirderList, True)
                    girderModuleInfo.interGirderModule += GetNeedSubArea(mfface, interGirder, True)
                    girderModuleInfo.interBoardModule += GetNeedSubArea(mfface, interBoard, True)
                    girderModuleInfo.interTYTGModule += GetNeedSubArea(mfface, interTYTG, True)
                    girderModuleInfo.interYXModule += GetNeedSubArea(mfface, interYZBList_YX, True)
                    girderModuleInfo.interYPModule += GetNeedSubArea(mfface, interYZYTBList_YP, True)
                    girderModuleInfo.interLJYModule += GetNeedSubArea(mfface, interYZBList_LJY, True)
                    girderModuleInfo.interStairsModule += GetNeedSubArea(mfface, interStairsList, True)
                    girderModuleInfo.interStairsLandingModule += GetNeedSubArea(mfface, interLandingList, True)

                End If
            End If

        Next

        '获取洞口面
        If isAddDt AndAlso dtFace IsNot Nothing AndAlso dtFace.Count > 0 Then

            ' Openings are processed only when isAddDt is set and dtFace holds faces. Otherwise
            ' DtArea is not touched.
            For Each dtface1 As FACE In dtFace
                ' Revit reports face area in square feet, so multiplying by 304.8 twice gives
                ' square millimetres. For example, 1 ft² becomes 92,903.04 mm². DtArea therefore
                ' holds mm² throughout, while the girderModuleInfo totals hold m².
                DtArea += dtface1.Area * 304.8 * 304.8      '需要计算面积

                ' The opening loop flags horizontal faces with the same normal test as the mould
                ' loop, so both loops choose the transform overload the same way.
                Dim isLongDt As Boolean = False '是否是长边面
                If Math.Abs(dtface1.ComputeNormal(New UV(0.5, 0.5)).Z - 1.0) < CalcTransform.PRECISION OrElse Math.Abs(dtface1.ComputeNormal(New UV(0.5, 0.5)).Z - -1.0) < CalcTransform.PRECISION Then
                    isLongDt = True
                End If

                ' The gross area above is added before this check, so an opening face skipped here
                ' keeps its full area in DtArea with nothing deducted.
                If isAddBottom OrElse Not dtface1.Equals(bottomFace) Then
                    '求与洞口的相交体

                    If TypeOf (dtface1) Is PlanarFace Then

                        '获取洞口相交体
                        Dim isSucceed As Boolean = CalcGeometry3D.GetRelativeCoordinate(dtface1, interLeft, interRight, interOrigin, interVecterX, interVectorY, xyzRef)

                        ' If the relative axes are not found, nothing is subtracted, and this
                        ' opening face keeps its whole gross area in DtArea.
                        If isSucceed Then
                            '把坐标值转换到axisInfo中
                            axisInfo.axisX = interLeft
                            axisInfo.axisY = interRight
                            axisInfo.originPt = interOrigin
                            axisInfo.vectorX = interVecterX
                            axisInfo.vectorY = interVectorY
                            axisInfo.yRef = yRef
                            axisInfo.xRef = xRef
                            axisInfo.xyzRef = xyzRef

                            '把几何数据转换到二维坐标系
                            Dim height2dGraphs() As CptLib.GraphicsWithHole = Nothing

                            ' The overload chosen here matches the mould loop: horizontal faces
                            ' are converted without axisInfo, and all others with it.
                            If isLongDt Then
                                CalcTransform.TransformFaceToAreaGraphy(dtface1, height2dGraphs)
                            Else
                                CalcTransform.TransformFaceToAreaGraphy(dtface1, axisInfo, height2dGraphs)
                            End If

                            ' This moves on to the next opening face.
                            If height2dGraphs Is Nothing Then Continue For
                            ' filterList is created afresh for each shape, so covers found for one
                            ' shape of an opening face are not subtracted again for another shape
                            ' of the same face.
                            For Each height2dGraph As CptLib.GraphicsWithHole In height2dGraphs


                                '获取构件覆盖体信息
                                Dim filterList As List(Of CptLib.BasicOverObjClass1) = Nothing
                                ' The opening pass uses the overload without inner-intersection
                                ' lists for every category, with the same priorities as the mould
                                ' pass.
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZZ, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZL, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZQ, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZB, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZYTB, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZKTB, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYZLT, axisInfo, 1, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListMTJ, axisInfo, 2, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListDLJC, axisInfo, 3, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListJSJ, axisInfo, 4, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListJCL, axisInfo, 5, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListTJX, axisInfo, 6, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListSBJC, axisInfo, 7, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListZM, axisInfo, 8, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListPole, axisInfo, 9, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListHJD, axisInfo, 10, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListWall, axisInfo, 11, filterList)
                                ' Both girder sets again use priority 12. In this pass the
                                ' priority does not choose a total, because every covered piece is
                                ' subtracted from DtArea in the same way.
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListGirder1, axisInfo, 12, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListGirder2, axisInfo, 12, filterList)
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListBoard, axisInfo, 13, filterList) '构件13
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListTYTG, axisInfo, 14, filterList) '构件14
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYX, axisInfo, 15, filterList)   '构件15
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListYP, axisInfo, 16, filterList)   '构件16
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListLJY, axisInfo, 17, filterList)   '构件17
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListStairs, axisInfo, 18, filterList)   '构件18
                                ' The landing category is the last to add covers. The full
                                ' filterList then holds covers from all 19 priorities gathered for
                                ' this opening shape.
                                GetAreaGraphyParam(height2dGraph, dtface1, isLongDt, diffListLanding, axisInfo, 19, filterList)   '构件19

                                '如果不存在相交体则不添加了
                                If filterList Is Nothing OrElse filterList.Count = 0 Then Continue For

                                Dim tmpOverObj As New CptLib.BasicOverObjClass1
                                tmpOverObj.priority = 0
                                ' The opening shape is wrapped at priority 0, exactly as in the
                                ' mould loop, before being handed to GetModuleOverObj.
                                tmpOverObj.obj = height2dGraph

                                Dim mouldOverLst As List(Of CptLib.BasicOverObjClass) = Nothing
                                ' As in the mould loop, GetModuleOverObj returns the covered
                                ' pieces, each carrying the id and priority set when the cover was
                                ' gathered.
                                GetModuleOverObj(tmpOverObj, filterList, mouldOverLst)

                                If mouldOverLst Is Nothing OrElse mouldOverLst.Count = 0 Then Continue For

                                For Each mouldOverObj As CptLib.BasicOverObjClass In mouldOverLst
                                    ' There is no unit conversion here, because the covered area
                                    ' is subtracted in mm², the same unit DtArea holds from its
                                    ' gross face area.
                                    Dim area As Double = mouldOverObj.obj.CalcArea
                                    ' For example, an opening face of 2 ft² first adds 2 ×
                                    ' 92,903.04 = 185,806.08 mm². If one covered piece has
                                    ' CalcArea 50,000, DtArea ends that face 135,806.08 mm² higher
                                    ' than before it.
                                    DtArea -= area

                                    ' This is the same duplicate-key guard as in the mould loop.
                                    If Not col3DCheckId.Contains(mouldOverObj.id.ToString) Then
                                        col3DCheckId.Add(mouldOverObj.id, mouldOverObj.id.ToString)
                                    End If
                                Next

                            Next
                        End If

                    Else
                        ' This shares the flag with the mould-face loop. If a non-planar mould
                        ' face already built these lists, they are reused here as they are.
                        If isLoopColInterWall Then

                            ' This block runs here only if no non-planar mould face came first. It
                            ' assigns every list that the subtractions below read.
                            solidListYZZ = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, allcolEleUseId, False)
                            solidListYZL = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, allcolEleUseId, False)
                            solidListYZQ = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, allcolEleUseId, False)
                            interYZBList = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, allcolEleUseId, False)
                            interYZYTBList = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, allcolEleUseId, False)
                            interYZKTBList = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, allcolEleUseId, False)
                            interYZLTList = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, allcolEleUseId, False)
                            interMTJList = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, allcolEleUseId, False)
                            interDLJCList = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, allcolEleUseId, False)
                            interJSJList = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, allcolEleUseId, False)
                            interJCLList = GetInterSolid(girderInterElem.colInterJCL, girderSolid, allcolEleUseId, False)
                            interTJXList = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, allcolEleUseId, False)
                            interSBJCList = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, allcolEleUseId, False)
                            interZMList = GetInterSolid(girderInterElem.colInterZM, girderSolid, allcolEleUseId, False)
                            interPoleList = GetInterSolid(girderInterElem.colInterPole, girderSolid, allcolEleUseId, False)
                            interHJDList = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, allcolEleUseId, False)
                            interWallList = GetInterSolid(girderInterElem.colInterTWall, girderSolid, allcolEleUseId, False)
                            interGirderList = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, allcolEleUseId, False)
                            interGirder = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, allcolEleUseId, False)
                            interBoard = GetInterSolid(girderInterElem.colInterBoard, girderSolid, allcolEleUseId, False)
                            interTYTG = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, allcolEleUseId, False)
                            interYZBList_YX = GetInterSolid(girderInterElem.colInterYX, girderSolid, allcolEleUseId, False)
                            interYZYTBList_YP = GetInterSolid(girderInterElem.colInterYP, girderSolid, allcolEleUseId, False)
                            interYZBList_LJY = GetInterSolid(girderInterElem.colInterLJY, girderSolid, allcolEleUseId, False)
                            interStairsList = GetInterSolid(girderInterElem.colInterStairs, girderSolid, allcolEleUseId, False)
                            interLandingList = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, allcolEleUseId, False)
                            ' Clearing the flag here also affects any later non-planar opening
                            ' faces, which then reuse these same lists.
                            isLoopColInterWall = False
                        End If

                        ' GetNeedSubArea gives the same unit it is added in at the mould faces,
                        ' m², so each result is scaled by 1000 twice to match DtArea. For example,
                        ' 0.02 m² becomes 20,000 mm².
                        DtArea -= GetNeedSubArea(dtface1, solidListYZZ, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, solidListYZL, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, solidListYZQ, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZBList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZYTBList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZKTBList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZLTList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interMTJList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interDLJCList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interJSJList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interJCLList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interTJXList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interSBJCList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interZMList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interPoleList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interHJDList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interWallList, True) * 1000.0 * 1000.0
                        ' Both girder lists are subtracted, matching the mould loop, where both
                        ' feed interGirderModule.
                        DtArea -= GetNeedSubArea(dtface1, interGirderList, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interGirder, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interBoard, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interTYTG, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZBList_YX, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZYTBList_YP, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interYZBList_LJY, True) * 1000.0 * 1000.0
                        DtArea -= GetNeedSubArea(dtface1, interStairsList, True) * 1000.0 * 1000.0
                        ' DtArea has no lower bound, so after this face it is simply its previous
                        ' value plus this face's gross area minus every cover subtracted for it.
                        DtArea -= GetNeedSubArea(dtface1, interLandingList, True) * 1000.0 * 1000.0

                    End If
                End If
            Next
        End If


        ' This runs after both loops, so it sees every id gathered by the intersection helpers.
        ' The early return for an empty face set bypasses it.
        AddErrorInfo(curEle, allcolEleUseId, calcItem)
        ' The totals are in m², while DtArea, returned by reference, is in mm².
        Return girderModuleInfo

    End Function

#End Region

End Class
