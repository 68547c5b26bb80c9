' Measures how much of each given face of a slab solid is covered by neighbouring building
' components, keeping a separate total for each component kind in a BoardModuleInfo and adding the
' ids of the covering elements to col3DCheckId. Before the face loop, each kind's element
' collection from boardInterElem is turned into a full solid list and a diff solid list measured
' against the slab solid. Planar faces are flattened into 2D graphics. Every kind's overlaps are
' gathered with a priority code, resolved together by GetModuleOverObj, and each resulting piece's
' area is added to the total for its code. Non-planar faces instead use solid intersections, built
' once, and GetNeedSubArea. Errors from every step are collected and reported once at the end
' against curEle and CalcItem.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports CPTCalc.CalcGeometry3D
Imports CptLib
Imports ElevationLib
Imports System.Math

Partial Public Class BoardClass
    Inherits BaseGraphy

#Region "计算单元所包括的建筑构件几何模块"
    ''' <summary>
    ''' 计算单元所包括的建筑构件几何模块(内墙、外墙、各种线、天花板、楼板或地面 、屋顶)
    ''' </summary>
    Private Function GetSlabIntersectModule(elem As Element,
                                            solid As Solid,
                                            colFace As List(Of Face),
                                            boardInterElem As BoardInterElem,
                                            ByRef col3DCheckId As Collection,
                                            CalcItem As String) As BoardModuleInfo
        ' Sums, for each component kind, how much of each face in colFace is covered by
        ' neighbouring elements, and adds the ids of those elements to col3DCheckId.
        Dim boardModuleInfo As New BoardModuleInfo
        ' Every solid-building call in both branches appends to this one collection, so a failure
        ' for one kind does not stop the other kinds from being measured; the whole collection is
        ' reported once, just before the return.
        Dim colErrorInfo As New Collection
        ' Every kind below is measured against this single solid, so all the full and diff lists
        ' share the same reference body.
        Dim exteriorModelSolid As Solid
        ' This is the same Solid object as the parameter, not a copy.
        exteriorModelSolid = solid

        '内墙
        Dim interYZZSolid As List(Of SolidInfo)
        ' For planar faces the diff list and the full list of a kind are passed together to
        ' GetAreaGraphyParam; the inter list is filled and read only in the non-planar branch.
        Dim diffYZZSolid As List(Of SolidInfo)
        ' The inter lists stay Nothing until a non-planar face is met. Planar faces use only the
        ' diff lists and the full lists.
        interYZZSolid = Nothing
        diffYZZSolid = New List(Of SolidInfo)
        ' The full list must already exist before the call, because GetInterAndDiffSolidYZZ fills
        ' it through its argument instead of returning a new list.
        Dim YZZSolid As New List(Of SolidInfo)
        ' Each of these calls fills the diff list and the full list for one component kind and
        ' appends any failures to colErrorInfo. That collection is reported once, after all faces
        ' are done.
        GetInterAndDiffSolidYZZ(exteriorModelSolid, boardInterElem.colInterYZZ, diffYZZSolid, YZZSolid, colErrorInfo, False)

        '内临时墙
        Dim interYZLSolid As List(Of SolidInfo)
        Dim diffYZLSolid As List(Of SolidInfo)
        interYZLSolid = Nothing
        diffYZLSolid = New List(Of SolidInfo)
        Dim YZLSolid As New List(Of SolidInfo)
        ' YZZ, YZL, YZQ, YZB, YZYTB, YZKTB and HJD each have a dedicated routine, while the other
        ' kinds share GetInterAndDiffSolid; all of them take the same argument order.
        GetInterAndDiffSolidYZL(exteriorModelSolid, boardInterElem.colInterYZL, diffYZLSolid, YZLSolid, colErrorInfo, False)

        '内幕墙
        Dim interYZQSolid As List(Of SolidInfo)
        Dim diffYZQSolid As List(Of SolidInfo)
        interYZQSolid = Nothing
        diffYZQSolid = New List(Of SolidInfo)
        Dim YZQSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZQ(exteriorModelSolid, boardInterElem.colInterYZQ, diffYZQSolid, YZQSolid, colErrorInfo, False)

        '内钢板墙
        Dim interYZBSolid As List(Of SolidInfo)
        Dim diffYZBSolid As List(Of SolidInfo)
        interYZBSolid = Nothing
        diffYZBSolid = New List(Of SolidInfo)
        Dim YZBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZB(exteriorModelSolid, boardInterElem.colInterYZB, diffYZBSolid, YZBSolid, colErrorInfo, False)

        '实体砌体（有填充图案的墙）内墙
        Dim interYZYTBSolid As List(Of SolidInfo)
        Dim diffYZYTBSolid As List(Of SolidInfo)
        interYZYTBSolid = Nothing
        diffYZYTBSolid = New List(Of SolidInfo)
        Dim YZYTBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZYTB(exteriorModelSolid, boardInterElem.colInterYZYTB, diffYZYTBSolid, YZYTBSolid, colErrorInfo, False)

        '空心砌体（有填充图案的墙）内墙
        Dim interYZKTBSolid As List(Of SolidInfo)
        Dim diffYZKTBSolid As List(Of SolidInfo)
        interYZKTBSolid = Nothing
        diffYZKTBSolid = New List(Of SolidInfo)
        Dim YZKTBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidYZKTB(exteriorModelSolid, boardInterElem.colInterYZKTB, diffYZKTBSolid, YZKTBSolid, colErrorInfo, False)

        '内软包
        Dim interYZLTSolid As List(Of SolidInfo)
        Dim diffYZLTSolid As List(Of SolidInfo)
        interYZLTSolid = Nothing
        diffYZLTSolid = New List(Of SolidInfo)
        Dim YZLTSolid As New List(Of SolidInfo)
        ' YZLT uses the shared GetInterAndDiffSolid, yet its overlaps are still tagged with code 1
        ' further down, so its area is split out by class key together with the other wall kinds.
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterYZLT, diffYZLTSolid, YZLTSolid, colErrorInfo, False)

        '洞口
        Dim interZMSolid As List(Of SolidInfo)
        Dim diffZMSolid As List(Of SolidInfo)
        interZMSolid = Nothing
        diffZMSolid = New List(Of SolidInfo)
        Dim ZMSolid As New List(Of SolidInfo)
        ' Openings go through the same shared routine; their overlaps are tagged with code 2 and
        ' totalled in interZMModule.
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterZM, diffZMSolid, ZMSolid, colErrorInfo, False)

        '柱子
        Dim interPoleSolid As List(Of SolidInfo)
        Dim diffPoleSolid As List(Of SolidInfo)
        interPoleSolid = Nothing
        diffPoleSolid = New List(Of SolidInfo)
        Dim PoleSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterPole, diffPoleSolid, PoleSolid, colErrorInfo, False)

        '幻灯片
        Dim interHJDSolid As List(Of SolidInfo)
        Dim diffHJDSolid As List(Of SolidInfo)
        interHJDSolid = Nothing
        diffHJDSolid = New List(Of SolidInfo)
        Dim HJDSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidHJD(exteriorModelSolid, boardInterElem.colInterHJD, diffHJDSolid, HJDSolid, colErrorInfo, False)

        '结构墙TWall
        Dim interTWallSolid As List(Of SolidInfo)
        Dim diffTWallSolid As List(Of SolidInfo)
        interTWallSolid = Nothing
        diffTWallSolid = New List(Of SolidInfo)
        Dim TWallSolid As New List(Of SolidInfo)
        ' TWall, Girder and Jsj each have their own list and their own code (5, 6 and 7), so their
        ' overlaps are never merged with the code 1 wall kinds.
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterTWall, diffTWallSolid, TWallSolid, colErrorInfo, False)

        '梁
        Dim interGirderSolid As List(Of SolidInfo)
        Dim diffGirderSolid As List(Of SolidInfo)
        interGirderSolid = Nothing
        diffGirderSolid = New List(Of SolidInfo)
        Dim GirderSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterGirder, diffGirderSolid, GirderSolid, colErrorInfo, False)

        '结施结构建筑构件jsj
        Dim interJsjSolid As List(Of SolidInfo)
        Dim diffJsjSolid As List(Of SolidInfo)
        interJsjSolid = Nothing
        diffJsjSolid = New List(Of SolidInfo)
        Dim JsjSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterJsj, diffJsjSolid, JsjSolid, colErrorInfo, False)

        '独立桩
        Dim interDGSolid As List(Of SolidInfo)
        Dim diffDGSolid As List(Of SolidInfo)
        interDGSolid = Nothing
        diffDGSolid = New List(Of SolidInfo)
        ' In this pre-pass piles go through GetDGInterAndDiffSolid, but the non-planar branch
        ' builds interDGSolid with the shared GetInterSolid.
        Dim DGSolid As New List(Of SolidInfo)
        ' Piles use their own routine, which takes no trailing flag.
        GetDGInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterDG, diffDGSolid, DGSolid, colErrorInfo)

        '立面虚幕墙
        Dim interLJYSolid As List(Of SolidInfo)
        Dim diffLJYSolid As List(Of SolidInfo)
        interLJYSolid = Nothing
        diffLJYSolid = New List(Of SolidInfo)
        Dim LJYSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterLJY, diffLJYSolid, LJYSolid, colErrorInfo, False)

        '楼板
        Dim diffBoardSolid As List(Of SolidInfo)
        ' Board and SlabEdge have no inter list, so they count only on planar faces, under codes
        ' 10 and 11; the non-planar branch adds nothing to interBoardModule or
        ' interSlabEdgeModule.
        diffBoardSolid = New List(Of SolidInfo)
        Dim BoardSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterBoard, diffBoardSolid, BoardSolid, colErrorInfo, False)

        '屋顶
        Dim diffSlabEdgeSolid As List(Of SolidInfo)
        diffSlabEdgeSolid = New List(Of SolidInfo)
        Dim SlabEdgeSolid As New List(Of SolidInfo)
        ' The roof kind is read from colInterSlabEdge3 and gets code 11 in the overlap step.
        GetInterAndDiffSolid(exteriorModelSolid, boardInterElem.colInterSlabEdge3, diffSlabEdgeSolid, SlabEdgeSolid, colErrorInfo, False)

        '是否进行交集判断
        Dim isClac As Boolean = True
        ' startX, startY, originPoint, vectorX and vectorY are declared once outside the loop and
        ' are handed to GetRelativeCoordinate to be set for each face; they are copied into
        ' axisInfo only when that call returns True.
        Dim startX As Line = Nothing
        Dim startY As Line = Nothing

        Dim originPoint As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' xRef and yRef are never changed in this method, so axisInfo always carries 0 for both.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = "xoy"
        Dim axisInfo As New MTJClass.AxisInformation
        ' Faces are handled one at a time and all totals accumulate across them, so a component
        ' that touches two faces adds its covered area from each face.
        For Each bottomFace As Face In colFace
            If TypeOf bottomFace Is PlanarFace Then
                '面是否是水平面
                Dim isHorFace As Boolean = False
                ' A planar face has the same normal everywhere, so sampling at (0.5, 0.5) is
                ' enough. A Z within PRECISION of +1 or -1 means the face is horizontal, facing
                ' either up or down.
                If Math.Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION _
                OrElse Math.Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                    ' Example: a downward face with normal (0, 0, -1) gives |-1 - (-1)| = 0 and is
                    ' horizontal, while a wall-like face with normal (1, 0, 0) gives Z = 0, which
                    ' lies 1 away from both targets, so for any PRECISION below 1 it stays
                    ' vertical; a tilted plane is also not horizontal.
                    isHorFace = True
                End If

                ' A face for which no local frame can be built is skipped and adds no area.
                If CalcGeometry3D.GetRelativeCoordinate(bottomFace,
                                                        startX,
                                                        startY,
                                                        originPoint,
                                                        vectorX,
                                                        vectorY,
                                                        xyzRef) = True Then

                    ' axisInfo is a single object reused for every face, so every field is
                    ' overwritten here before it is used.
                    axisInfo.axisX = startX
                    ' The axes and origin describe the local frame of this face, which the
                    ' vertical branch of TransformFaceToAreaGraphy uses to flatten the face.
                    axisInfo.axisY = startY
                    axisInfo.originPt = originPoint
                    axisInfo.vectorX = vectorX
                    axisInfo.vectorY = vectorY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef

                    ' One face can produce several graphics, for example one per separate region,
                    ' and each is tested on its own below.
                    Dim areaGraphyArr As GraphicsWithHole() = Nothing
                    ' Horizontal faces are turned into graphics as they are. Vertical faces need
                    ' the local axes to flatten them into two dimensions.
                    If isHorFace Then   '水平面
                        ' No axis information is passed here, since a horizontal face can be
                        ' projected without a local frame.
                        Call CalcTransform.TransformFaceToAreaGraphy(bottomFace, areaGraphyArr)
                    Else    '竖直面
                        ' Vertical and tilted faces are projected into the plane given by
                        ' axisInfo, so the component graphics built from the same axisInfo land in
                        ' the same 2D coordinates.
                        Call CalcTransform.TransformFaceToAreaGraphy(bottomFace, axisInfo, areaGraphyArr)
                    End If

                    '计算面的正交图形与洞口图形或其他构件正交图形交集的面积并剪掉不参与的模块部分
                    If areaGraphyArr IsNot Nothing Then
                        ' Each graphic starts a fresh parameter list, so an overlap found on one
                        ' graphic is never resolved against another graphic of the same face.
                        For Each areaGraphy As GraphicsWithHole In areaGraphyArr
                            ' The list starts as Nothing for every graphic, and the calls below
                            ' add to it; the Nothing check after them covers the case where no
                            ' kind touches this graphic.
                            Dim areaGraphyParalist As List(Of BasicOverObjClass1) = Nothing
                            ' The priority code passed here must match the Select Case below. Code
                            ' 1 covers every wall-like kind, and codes 2 to 11 each stand for one
                            ' component type. All calls add to the same list, so every overlap on
                            ' this graphic is resolved together.
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZZSolid, diffYZZSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZLSolid, diffYZLSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZQSolid, diffYZQSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZBSolid, diffYZBSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZYTBSolid, diffYZYTBSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZKTBSolid, diffYZKTBSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, YZLTSolid, diffYZLTSolid, axisInfo, 1, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, ZMSolid, diffZMSolid, axisInfo, 2, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, PoleSolid, diffPoleSolid, axisInfo, 3, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, HJDSolid, diffHJDSolid, axisInfo, 4, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, TWallSolid, diffTWallSolid, axisInfo, 5, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, GirderSolid, diffGirderSolid, axisInfo, 6, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, JsjSolid, diffJsjSolid, axisInfo, 7, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, DGSolid, diffDGSolid, axisInfo, 8, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, LJYSolid, diffLJYSolid, axisInfo, 9, areaGraphyParalist)
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, BoardSolid, diffBoardSolid, axisInfo, 10, areaGraphyParalist)
                            ' SlabEdge is added last with code 11, completing the eleven codes
                            ' that the Select Case below reads.
                            Call GetAreaGraphyParam(areaGraphy, bottomFace, isHorFace, SlabEdgeSolid, diffSlabEdgeSolid, axisInfo, 11, areaGraphyParalist)

                            '判断重合的面域
                            If areaGraphyParalist Is Nothing OrElse areaGraphyParalist.Count = 0 Then
                                ' With no candidate overlaps the graphic is skipped, so
                                ' GetModuleOverObj is never called with an empty list.
                                Continue For
                            End If
                            Dim areaGraphyObj As New BasicOverObjClass1
                            ' Priority 0 marks the face graphic itself, so it is never confused
                            ' with a component code from 1 to 11.
                            areaGraphyObj.priority = 0
                            ' The face graphic itself is passed as the base object, and the
                            ' candidate component graphics are resolved against it.
                            areaGraphyObj.obj = areaGraphy
                            Dim areaDeleteList As List(Of BasicOverObjClass) = Nothing
                            ' Each item in areaDeleteList carries the priority and element id that
                            ' are used below to total and record the overlap.
                            Call GetModuleOverObj(areaGraphyObj, areaGraphyParalist, areaDeleteList)

                            ' A Nothing list and an empty list both mean no overlap piece was
                            ' found, and then nothing is added or recorded for this graphic.
                            If areaDeleteList IsNot Nothing AndAlso areaDeleteList.Count <> 0 Then
                                For Each areaDeleteObj As BasicOverObjClass In areaDeleteList
                                    ' Each overlap area is divided by 1,000 twice before it is
                                    ' added, so an overlap of 2,500,000 becomes 2.5 in the totals.
                                    Dim calcArea As Double = areaDeleteObj.obj.CalcArea() / 1000 / 1000

                                    ' The priority returned on each piece is the code that was
                                    ' handed to GetAreaGraphyParam, which is how the area finds
                                    ' its way back to the right kind.
                                    Dim priority As Integer = areaDeleteObj.priority
                                    ' An item with a code outside 1 to 11 adds to no total, but
                                    ' its element is still recorded below.
                                    Select Case priority
                                        ' Seven kinds share code 1, so the element's own class
                                        ' key, not the list it came from, picks which of the seven
                                        ' totals receives the area.
                                        Case 1  '立面模板墙
                                            ''拆分累加
                                            Dim classkey As String = MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(areaDeleteObj.id)), PubModule.m_doc,
                                                                                c_PropertyMode)
                                            ' The class key is looked up from the element in
                                            ' PubModule.m_doc using c_PropertyMode; a key that
                                            ' matches none of the branches means the area is added
                                            ' to no total.
                                            If classkey = c_YZZ Then
                                                boardModuleInfo.interYZZModule += calcArea
                                            ElseIf classkey = c_YZL Then
                                                boardModuleInfo.interYZLModule += calcArea
                                            ElseIf classkey = c_YZQ OrElse classkey = c_yzqq Then
                                                boardModuleInfo.interYZQModule += calcArea
                                            ElseIf classkey = c_YZB Then
                                                boardModuleInfo.interYZBModule += calcArea
                                            ElseIf classkey = c_YZYTB Then
                                                boardModuleInfo.interYZYTBModule += calcArea
                                            ElseIf classkey = c_YZKTB Then
                                                boardModuleInfo.interYZKTBModule += calcArea
                                            ElseIf classkey = c_YZLT Then
                                                boardModuleInfo.interYZLTModule += calcArea
                                            End If
                                        Case 2 '洞口
                                            ' Each of the codes 2 to 11 maps to exactly one field,
                                            ' so the area is added without any further lookup.
                                            boardModuleInfo.interZMModule += calcArea
                                        Case 3  '柱子
                                            boardModuleInfo.interPoleModule += calcArea
                                        Case 4  ' 幻灯
                                            boardModuleInfo.interHJDModule += calcArea
                                        Case 5  '结构墙
                                            boardModuleInfo.interTWallModule += calcArea
                                        Case 6  '梁
                                            boardModuleInfo.interGirderModule += calcArea
                                        Case 7  '结施结构建筑构件
                                            boardModuleInfo.interJSJModule += calcArea
                                        Case 8  '独立桩
                                            boardModuleInfo.interDGModule += calcArea
                                        Case 9  '立面虚幕墙
                                            boardModuleInfo.interLJYModule += calcArea
                                        Case 10     '楼板
                                            boardModuleInfo.interBoardModule += calcArea
                                        Case 11     '屋顶
                                            boardModuleInfo.interSlabEdgeModule += calcArea
                                    End Select
                                    ''添加重合的图元
                                    If Not col3DCheckId.Contains(areaDeleteObj.id.ToString) Then
                                        ' Collection keys are strings, and adding a key that is
                                        ' already present raises an error, so the Contains check
                                        ' keeps each id only once. Example: an element that covers
                                        ' two faces is added on the first face and skipped on the
                                        ' second. The value stored is the id itself, keyed by its
                                        ' string form.
                                        Call col3DCheckId.Add(areaDeleteObj.id, areaDeleteObj.id.ToString)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Else    '不是平面面回到原生体去取截面几何体
                ' Non-planar faces skip the 2D graphic path. Each component solid is intersected
                ' with the slab solid, and the area it covers on the face is added directly, with
                ' no overlap resolution between component kinds.
                If isClac = True Then
                    ' These calls run only for the first non-planar face, and they replace the
                    ' Nothing left in each inter list by the code at the top of the method.
                    interYZZSolid = GetInterSolidYZZ(boardInterElem.colInterYZZ, exteriorModelSolid, colErrorInfo, False)
                    interYZLSolid = GetInterSolidYZL(boardInterElem.colInterYZL, exteriorModelSolid, colErrorInfo, False)
                    interYZQSolid = GetInterSolidYZQ(boardInterElem.colInterYZQ, exteriorModelSolid, colErrorInfo, False)
                    interYZBSolid = GetInterSolidYZB(boardInterElem.colInterYZB, exteriorModelSolid, colErrorInfo, False)
                    interYZYTBSolid = GetInterSolidYZYTB(boardInterElem.colInterYZYTB, exteriorModelSolid, colErrorInfo, False)
                    interYZKTBSolid = GetInterSolidYZKTB(boardInterElem.colInterYZKTB, exteriorModelSolid, colErrorInfo, False)
                    interYZLTSolid = GetInterSolid(boardInterElem.colInterYZLT, exteriorModelSolid, colErrorInfo, False)
                    interZMSolid = GetInterSolid(boardInterElem.colInterZM, exteriorModelSolid, colErrorInfo, False)
                    interPoleSolid = GetInterSolid(boardInterElem.colInterPole, exteriorModelSolid, colErrorInfo, False)
                    interHJDSolid = GetInterSolidHJD(boardInterElem.colInterHJD, exteriorModelSolid, colErrorInfo, False)
                    interTWallSolid = GetInterSolid(boardInterElem.colInterTWall, exteriorModelSolid, colErrorInfo, False)
                    interGirderSolid = GetInterSolid(boardInterElem.colInterGirder, exteriorModelSolid, colErrorInfo, False)
                    interJsjSolid = GetInterSolid(boardInterElem.colInterJsj, exteriorModelSolid, colErrorInfo, False)
                    interDGSolid = GetInterSolid(boardInterElem.colInterDG, exteriorModelSolid, colErrorInfo, False)
                    interLJYSolid = GetInterSolid(boardInterElem.colInterLJY, exteriorModelSolid, colErrorInfo, False)

                    ' Clearing the flag makes later non-planar faces reuse the lists built for the
                    ' first one; neither the slab solid nor the element collections are reassigned
                    ' inside the loop.
                    isClac = False
                End If
                ' Unlike the planar branch, each kind here is measured separately, so an area
                ' covered by two kinds at once is counted for both of them.
                boardModuleInfo.interYZZModule += GetNeedSubArea(bottomFace, interYZZSolid, True)
                boardModuleInfo.interYZLModule += GetNeedSubArea(bottomFace, interYZLSolid, True)
                boardModuleInfo.interYZQModule += GetNeedSubArea(bottomFace, interYZQSolid, True)
                boardModuleInfo.interYZBModule += GetNeedSubArea(bottomFace, interYZBSolid, True)
                boardModuleInfo.interYZYTBModule += GetNeedSubArea(bottomFace, interYZYTBSolid, True)
                boardModuleInfo.interYZKTBModule += GetNeedSubArea(bottomFace, interYZKTBSolid, True)
                boardModuleInfo.interYZLTModule += GetNeedSubArea(bottomFace, interYZLTSolid, True)
                boardModuleInfo.interZMModule += GetNeedSubArea(bottomFace, interZMSolid, True)
                boardModuleInfo.interPoleModule += GetNeedSubArea(bottomFace, interPoleSolid, True)
                boardModuleInfo.interHJDModule += GetNeedSubArea(bottomFace, interHJDSolid, True)
                boardModuleInfo.interTWallModule += GetNeedSubArea(bottomFace, interTWallSolid, True)
                boardModuleInfo.interJSJModule += GetNeedSubArea(bottomFace, interJsjSolid, True)
                ' The order of these additions has no effect, because each call adds to its own
                ' field of boardModuleInfo.
                boardModuleInfo.interGirderModule += GetNeedSubArea(bottomFace, interGirderSolid, True)
                boardModuleInfo.interLJYModule += GetNeedSubArea(bottomFace, interLJYSolid, True)
                boardModuleInfo.interDGModule += GetNeedSubArea(bottomFace, interDGSolid, True)
            End If
        Next

        '错误信息添加
        Call AddErrorInfo(curEle, colErrorInfo, CalcItem)

        ' The returned totals combine the planar and non-planar branches; a kind that overlapped
        ' nothing keeps whatever value BoardModuleInfo gives it at creation.
        Return boardModuleInfo
    End Function
#End Region

End Class
