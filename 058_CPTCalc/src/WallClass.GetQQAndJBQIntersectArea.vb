' Works out, for one solid, the area of its faces taken up by each category of intersecting
' elements, and adds each category's area into its own ByRef total. Both methods first pass the
' solid and every element collection to GetInterAndDiffSolid (GetInterAndDiffSolidMCD for MCD),
' giving each category a pair of SolidInfo lists and sharing one virtualVoids collection. When the
' first face is planar, faces are turned into GraphicsWithHole shapes and GetAreaGraphyParam
' gathers tagged candidates per category. GetModuleOverObj then resolves those candidates into
' pieces, and each piece's CalcArea is routed to a total by its tag. When the first face is not
' planar, GetInterSolid and GetNeedSubArea give each category's area straight from that face.
' Element ids are recorded once each in col3DCheckId, and virtualVoids is handed to AddErrorInfo
' at the end.
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "墙面空洞"

    ''' <summary>
    ''' 获取Face所在的Solid中需扣减的面积 
    ''' </summary>
    ''' <param name="curSolid">坐标系下的解析对象</param>
    ''' <param name="colFace">坐标系下的目标面集</param>
    ''' <param name="colInterPole">相交构件集合</param>
    ''' <param name="colInterTWall">相交构件集合</param>
    ''' <param name="colInterGirder">相交构件集合</param>
    ''' <param name="colInterBoard">相交构件集合</param>
    ''' <param name="colInterQWall">相交构件集合</param>
    ''' <param name="colInterLJY">相交构件集合</param>
    ''' <param name="colInterZM">相交构件集合</param>
    ''' <param name="colInterBJY">相交构件集合</param>
    ''' <param name="calcItem">计算项名称</param>
    ''' <param name="outPoleArea">柱扣减面积</param>
    ''' <param name="outTWallArea">墙扣减面积</param>
    ''' <param name="outGirderArea">梁扣减面积</param>
    ''' <param name="outBoardArea">板扣减面积</param>
    ''' <param name="outQWallArea">圈梁扣减面积</param>
    ''' <param name="outLJYArea">楼梯扣减面积</param>
    ''' <param name="outZMArea">幕墙扣减面积</param>
    ''' <param name="outBJYArea">门洞扣减面积</param>
    ''' <param name="col3DCheckId">3d检查ID</param>
    Public Sub GetQQIntersectArea(ByVal curSolid As Solid, ByVal colFace As List(Of Face), ByVal colInterPole As Collection, ByVal colInterTWall As Collection, ByVal colInterGirder As Collection, ByVal colInterBoard As Collection, ByVal colInterQWall As Collection, ByVal colInterLJY As Collection,
                                   ByVal colInterZM As Collection, ByVal colInterBJY As Collection, ByRef outPoleArea As Double, ByRef outTWallArea As Double, ByRef outGirderArea As Double, ByRef outBoardArea As Double, ByRef outQWallArea As Double,
                                   ByRef outLJYArea As Double, ByRef outZMArea As Double, ByRef outBJYArea As Double, ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' An empty face list returns at once, leaving every total and col3DCheckId as they came
        ' in; this is what makes the later colFace.Item(0) read valid.
        If colFace.Count = 0 Then
            Return
        End If
        ' Work runs only if at least one of the eight collections is non-Nothing and non-empty;
        ' otherwise the method ends with nothing changed and AddErrorInfo not called. A Nothing
        ' collection sitting among non-empty ones is still passed on to the solid queries below.
        If Not (colInterPole Is Nothing OrElse colInterPole.Count = 0) OrElse
           Not (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) OrElse
           Not (colInterTWall Is Nothing OrElse colInterTWall.Count = 0) OrElse
           Not (colInterBoard Is Nothing OrElse colInterBoard.Count = 0) OrElse
           Not (colInterLJY Is Nothing OrElse colInterLJY.Count = 0) OrElse
           Not (colInterZM Is Nothing OrElse colInterZM.Count = 0) OrElse
           Not (colInterBJY Is Nothing OrElse colInterBJY.Count = 0) OrElse
           Not (colInterQWall Is Nothing OrElse colInterQWall.Count = 0) Then
            ' accurSolid is the same Solid reference as curSolid. virtualVoids is a single
            ' collection handed to every solid query below and finally to AddErrorInfo, so
            ' whatever those calls place in it is reported together in one call.
            Dim accurSolid As Solid = curSolid
            '求墙及交集构件Solid
            Dim virtualVoids As New Collection()
            '求墙与柱的交集Solid
            Dim colInterPoleSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterPoleSolidListArr As New List(Of SolidInfo)    '不相交solid
            ' Each category gets its own pair of lists, and both lists are later given to
            ' GetAreaGraphyParam with the second (non-intersecting) list first; they are used only
            ' in the planar branch.
            GetInterAndDiffSolid(accurSolid, colInterPole, colInterPoleSolidListArr, noInterPoleSolidListArr, virtualVoids, False)
            '求墙与幕墙的交集Solid
            Dim colInterZMSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterZMSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterZM, colInterZMSolidListArr, noInterZMSolidListArr, virtualVoids, False)
            '求墙与楼梯洞口的交集Solid
            Dim colInterLJYSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterLJYSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterLJY, colInterLJYSolidListArr, noInterLJYSolidListArr, virtualVoids, False)
            '求墙与门洞的交集Solid
            Dim colInterBJYSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterBJYSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterBJY, colInterBJYSolidListArr, noInterBJYSolidListArr, virtualVoids, False)
            '求墙与Tz的交集Solid
            Dim colInterTWallSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterTWallSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterTWall, colInterTWallSolidListArr, noInterTWallSolidListArr, virtualVoids, False)
            '求墙与梁的交集Solid
            Dim colInterGirderSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterGirderSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterGirder, colInterGirderSolidListArr, noInterGirderSolidListArr, virtualVoids, False)
            '求墙与板的交集Solid
            Dim colInterBoardSolidListArr As New List(Of SolidInfo)
            Dim noInterBoardSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterBoard, colInterBoardSolidListArr, noInterBoardSolidListArr, virtualVoids, False)
            '求墙与圈梁的交集Solid
            Dim colInterQWallSolidListArr As New List(Of SolidInfo)
            Dim noInterQWallSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterQWall, colInterQWallSolidListArr, noInterQWallSolidListArr, virtualVoids, False)
            '计算每个面上边缘所占面积
            Dim dic As New Collection()

            ' These lists stay empty in the planar branch; only the non-planar branch replaces
            ' them with GetInterSolid results.
            Dim colInterPoleSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterTWallSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterGirderSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterBoardSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterQWallSolidList As New List(Of SolidInfo)  '相交solid
            Dim colInterZMSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterLJYSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterBJYSolidList As New List(Of SolidInfo)   '相交solid
            ' Starts True, so the GetInterSolid block in the non-planar branch runs once per call.
            Dim isFaceCompleteErrorFlag As Boolean = True
            Dim axisX As Line = Nothing
            Dim axisY As Line = Nothing
            Dim originPt As XYZ = Nothing
            Dim vectorX As XYZ = Nothing
            Dim vectorY As XYZ = Nothing
            ' xRef and yRef stay 0 and are copied into struAxisInfo as they are; xyzRef starts as
            ' 平面图 and is also passed to GetRelativeCoordinate before being copied.
            Dim xRef As Double = 0
            Dim yRef As Double = 0
            Dim xyzRef As String = "平面图"
            Dim struAxisInfo As MTJClass.AxisInformation = New MTJClass.AxisInformation
            ' Only the first face of colFace is examined, so later faces in the list add nothing
            ' in this method.
            Dim curFaceMod As Face = colFace.Item(0)
            If TypeOf curFaceMod Is PlanarFace Then
                Dim IsTopOrBottomFace As Boolean = False
                ' A planar face has a single normal, so sampling it at UV (0.5, 0.5) is enough. A
                ' normal Z within PRECISION of 1 or -1 marks a top or bottom face. For example, Z
                ' = -1 gives |Z + 1| = 0, which counts as horizontal, while a wall-side normal
                ' (1,0,0) gives 1 for both tests and does not.
                If Math.Abs(curFaceMod.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFaceMod.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    IsTopOrBottomFace = True
                End If
                ' The frame is computed for every planar face, even though only non-horizontal
                ' faces use it for projection; if GetRelativeCoordinate returns False the method
                ' ends at the Exit Sub further down.
                If CalcGeometry3D.GetRelativeCoordinate(curFaceMod, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then
                    struAxisInfo.axisX = axisX
                    struAxisInfo.axisY = axisY
                    struAxisInfo.originPt = originPt
                    struAxisInfo.vectorX = vectorX
                    struAxisInfo.vectorY = vectorY
                    struAxisInfo.yRef = yRef
                    struAxisInfo.xRef = xRef
                    struAxisInfo.xyzRef = xyzRef
                    Dim arrGraphyWithHole As CptLib.GraphicsWithHole() = Nothing
                    ' Horizontal faces use the TransformFaceToAreaGraphy overload without
                    ' struAxisInfo; all other faces are projected through the frame just built.
                    If IsTopOrBottomFace Then
                        CalcTransform.TransformFaceToAreaGraphy(curFaceMod, arrGraphyWithHole)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFaceMod, struAxisInfo, arrGraphyWithHole)
                    End If
                    ' If no graphics come back, the method ends with every total untouched and
                    ' AddErrorInfo skipped.
                    If Not arrGraphyWithHole Is Nothing Then
                        For Each itemGra As GraphicsWithHole In arrGraphyWithHole
                            ' Declared inside the loop, so each graphic starts from Nothing and
                            ' its candidates never mix with another graphic's; all eight
                            ' GetAreaGraphyParam calls below receive this same variable.
                            Dim boardOverGraphyList As List(Of BasicOverObjClass1) = Nothing
                            ' The number passed is the category tag: 1 ZM, 2 Pole, 3 TWall, 4
                            ' Girder, 5 Board, 6 QWall, 7 LJY, 8 BJY. The Select Case below maps
                            ' overcurve.priority with this same numbering, so a tag and its Case
                            ' must change together or area lands in the wrong total.
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterZMSolidListArr, colInterZMSolidListArr, struAxisInfo, 1, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterPoleSolidListArr, colInterPoleSolidListArr, struAxisInfo, 2, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterTWallSolidListArr, colInterTWallSolidListArr, struAxisInfo, 3, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterGirderSolidListArr, colInterGirderSolidListArr, struAxisInfo, 4, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterBoardSolidListArr, colInterBoardSolidListArr, struAxisInfo, 5, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterQWallSolidListArr, colInterQWallSolidListArr, struAxisInfo, 6, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterLJYSolidListArr, colInterLJYSolidListArr, struAxisInfo, 7, boardOverGraphyList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterBJYSolidListArr, colInterBJYSolidListArr, struAxisInfo, 8, boardOverGraphyList)
                            ' A graphic with no overlapping parts is skipped; later graphics and
                            ' AddErrorInfo still run.
                            If boardOverGraphyList Is Nothing OrElse boardOverGraphyList.Count = 0 Then
                                Continue For
                            End If

                            Dim graphicModel As BasicOverObjClass1 = New BasicOverObjClass1
                            ' The face graphic gets priority 0, which lies outside the tags 1 to
                            ' 8, so an output item carrying 0 would match no Case and add to no
                            ' total.
                            graphicModel.priority = 0  '保证每个TrussWallGraphy只有一个OVERlAP
                            graphicModel.obj = itemGra
                            Dim allOvercurvesOut As List(Of BasicOverObjClass) = Nothing
                            ' GetModuleOverObj is given the face graphic and this graphic's
                            ' candidate list; the items it returns in allOvercurvesOut are what
                            ' get summed and recorded below.
                            GetModuleOverObj(graphicModel, boardOverGraphyList, allOvercurvesOut)   '得到面与各个板洞口的OverObject

                            ' A graphic with no overlap is skipped as well.
                            If allOvercurvesOut Is Nothing OrElse allOvercurvesOut.Count = 0 Then
                                Continue For
                            Else
                                For Each overcurve As BasicOverObjClass In allOvercurvesOut
                                    ' Areas add onto whatever the caller passed in, because the
                                    ' totals are ByRef and never reset here. For example,
                                    ' outPoleArea = 1.0 on entry plus two priority-2 pieces of 0.5
                                    ' and 0.25 leaves 1.75, so callers must zero totals themselves
                                    ' to get one call's area alone.
                                    Dim curArea As Double = overcurve.obj.CalcArea
                                    ' A priority outside 1 to 8 matches no Case, so its area is
                                    ' dropped, but its id is still recorded below.
                                    Select Case overcurve.priority
                                        Case 1   '属于幕墙的
                                            outZMArea += curArea
                                        Case 2   '属于柱
                                            outPoleArea += curArea
                                        Case 3   '属于LW
                                            outTWallArea += curArea
                                        Case 4   '属于TZ
                                            outGirderArea += curArea
                                        Case 5   '属于Board
                                            outBoardArea += curArea
                                        Case 6   '属于TWall
                                            outQWallArea += curArea
                                        Case 7   '属于LJY
                                            outLJYArea += curArea
                                        Case 8   '属于BJY
                                            outBJYArea += curArea
                                    End Select
                                    ' col3DCheckId is keyed by the id text, and Collection.Add
                                    ' throws on a duplicate key. The Contains test keeps an
                                    ' element that yields several pieces, or one already added by
                                    ' an earlier call, from failing on the second add.
                                    If Not col3DCheckId.Contains(overcurve.id.ToString) Then
                                        col3DCheckId.Add(overcurve.id, overcurve.id.ToString)
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Exit Sub
                    End If
                Else
                    ' Reached when GetRelativeCoordinate fails; like the exit for a Nothing
                    ' transform, this leaves the method before AddErrorInfo with no total changed.
                    Exit Sub
                End If
            Else
                If isFaceCompleteErrorFlag Then
                    ' For a non-planar face, GetInterSolid runs once per category against the same
                    ' solid and the shared virtualVoids, and its results replace the empty lists
                    ' declared above.
                    colInterZMSolidList = GetInterSolid(colInterZM, accurSolid, virtualVoids, False)
                    colInterPoleSolidList = GetInterSolid(colInterPole, accurSolid, virtualVoids, False)
                    colInterTWallSolidList = GetInterSolid(colInterTWall, accurSolid, virtualVoids, False)
                    colInterGirderSolidList = GetInterSolid(colInterGirder, accurSolid, virtualVoids, False)
                    colInterBoardSolidList = GetInterSolid(colInterBoard, accurSolid, virtualVoids, False)
                    colInterQWallSolidList = GetInterSolid(colInterQWall, accurSolid, virtualVoids, False)
                    colInterLJYSolidList = GetInterSolid(colInterLJY, accurSolid, virtualVoids, False)
                    colInterBJYSolidList = GetInterSolid(colInterBJY, accurSolid, virtualVoids, False)
                    isFaceCompleteErrorFlag = False
                End If
                '计算面积
                outZMArea += GetNeedSubArea(curFaceMod, colInterZMSolidList, True)
                ' GetNeedSubArea works on the first face alone, with True as its third argument,
                ' and each result is added straight onto its category total. Nothing is recorded
                ' in col3DCheckId on this path.
                outPoleArea += GetNeedSubArea(curFaceMod, colInterPoleSolidList, True)
                outTWallArea += GetNeedSubArea(curFaceMod, colInterTWallSolidList, True)
                outGirderArea += GetNeedSubArea(curFaceMod, colInterGirderSolidList, True)
                outBoardArea += GetNeedSubArea(curFaceMod, colInterBoardSolidList, True)
                outQWallArea += GetNeedSubArea(curFaceMod, colInterQWallSolidList, True)
                outLJYArea += GetNeedSubArea(curFaceMod, colInterLJYSolidList, True)
                outBJYArea += GetNeedSubArea(curFaceMod, colInterBJYSolidList, True)
            End If

            '添加cad格式报错信息
            AddErrorInfo(curEle, virtualVoids, calcItem)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same scheme as GetQQIntersectArea for the Pole, TWall, Girder, Board, QWall,
    ''' JBQ, QFG, CT and MCD categories. In the planar case it walks every face in faces and gathers
    ''' candidates from all of them before resolving any. Totals are ByRef and added onto, and each
    ''' id is stored once in col3DCheckId.
    ''' </summary>
    Public Sub GetJBQIntersectArea(ByVal curSolid As Solid, ByVal faces As List(Of Face), ByVal colInterPole As Collection, ByVal colInterTWall As Collection, ByVal colInterGirder As Collection,
                                        ByVal colInterBoard As Collection, ByVal colInterQWall As Collection, ByVal colInterJBQ As Collection, ByVal colInterQFG As Collection, ByVal colInterCT As Collection, ByVal colInterMCD As Collection,
                                        ByRef outPoleArea As Double, ByRef outTWallArea As Double, ByRef outGirderArea As Double, ByRef outBoardArea As Double, ByRef outQWallArea As Double, ByRef outJBQArea As Double, ByRef outQFGArea As Double, ByRef outCTArea As Double, ByRef outMCDArea As Double,
                                        ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' There is no empty-face check here: once any collection has items, faces must hold at
        ' least one face, since Item(0) is read below. If every collection is Nothing or empty,
        ' the method does nothing and AddErrorInfo is not called.
        If Not (colInterPole Is Nothing OrElse colInterPole.Count = 0) OrElse
           Not (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) OrElse
           Not (colInterTWall Is Nothing OrElse colInterTWall.Count = 0) OrElse
           Not (colInterBoard Is Nothing OrElse colInterBoard.Count = 0) OrElse
           Not (colInterQWall Is Nothing OrElse colInterQWall.Count = 0) OrElse
           (Not colInterJBQ Is Nothing AndAlso colInterJBQ.Count <> 0) OrElse
           (Not colInterQFG Is Nothing AndAlso colInterQFG.Count <> 0) OrElse
           (Not colInterMCD Is Nothing AndAlso colInterMCD.Count <> 0) OrElse
           (Not colInterCT Is Nothing AndAlso colInterCT.Count <> 0) Then
            Dim accurSolid As Solid = curSolid
            '求墙及交集构件Solid
            Dim virtualVoids As New Collection()
            '求墙与柱的交集Solid
            Dim colInterPoleSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterPoleSolidListArr As New List(Of SolidInfo)    '不相交solid
            ' Same pairing step as in GetQQIntersectArea, run for nine categories into the one
            ' shared virtualVoids; each pair is used only in the planar branch.
            GetInterAndDiffSolid(accurSolid, colInterPole, colInterPoleSolidListArr, noInterPoleSolidListArr, virtualVoids, False)
            '求墙与Tz的交集Solid
            Dim colInterTWallSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterTWallSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterTWall, colInterTWallSolidListArr, noInterTWallSolidListArr, virtualVoids, False)
            '求墙与梁的交集Solid
            Dim colInterGirderSolidListArr As New List(Of SolidInfo)   '相交solid
            Dim noInterGirderSolidListArr As New List(Of SolidInfo)    '不相交solid
            GetInterAndDiffSolid(accurSolid, colInterGirder, colInterGirderSolidListArr, noInterGirderSolidListArr, virtualVoids, False)
            '求墙与板的交集Solid
            Dim colInterBoardSolidListArr As New List(Of SolidInfo)
            Dim noInterBoardSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterBoard, colInterBoardSolidListArr, noInterBoardSolidListArr, virtualVoids, False)
            '求墙与圈梁的交集Solid
            Dim colInterQWallSolidListArr As New List(Of SolidInfo)
            Dim noInterQWallSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterQWall, colInterQWallSolidListArr, noInterQWallSolidListArr, virtualVoids, False)
            '求墙与JBQ交集Solid
            Dim colInterJBQSolidListArr As New List(Of SolidInfo)
            Dim noInterJBQSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterJBQ, colInterJBQSolidListArr, noInterJBQSolidListArr, virtualVoids, False)
            '求墙与QFG交集Solid
            Dim colInterQFGSolidListArr As New List(Of SolidInfo)
            Dim noInterQFGSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterQFG, colInterQFGSolidListArr, noInterQFGSolidListArr, virtualVoids, False)
            '求墙与CT交集Solid
            Dim colInterCTSolidListArr As New List(Of SolidInfo)
            Dim noInterCTSolidListArr As New List(Of SolidInfo)
            GetInterAndDiffSolid(accurSolid, colInterCT, colInterCTSolidListArr, noInterCTSolidListArr, virtualVoids, False)
            '求墙与MCD交集Solid
            Dim colInterMCDSolidListArr As New List(Of SolidInfo)
            Dim noInterMCDSolidListArr As New List(Of SolidInfo)
            ' MCD uses GetInterAndDiffSolidMCD instead of GetInterAndDiffSolid, with the same
            ' argument layout; its lists join the others as tag 9.
            GetInterAndDiffSolidMCD(accurSolid, colInterMCD, colInterMCDSolidListArr, noInterMCDSolidListArr, virtualVoids, False)
            '计算每个面上边缘所占面积
            Dim dic As New Collection()

            Dim colInterPoleSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterTWallSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterGirderSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterBoardSolidList As New List(Of SolidInfo)   '相交solid
            Dim colInterQWallSolidList As New List(Of SolidInfo)
            Dim colInterJBQSolidList As New List(Of SolidInfo)
            Dim colInterQFGSolidList As New List(Of SolidInfo)
            Dim colInterCTSolidList As New List(Of SolidInfo)
            Dim colInterMCDSolidList As New List(Of SolidInfo)  '相交solid
            ' Starts True, so the GetInterSolid block in the non-planar branch runs once.
            Dim isFaceCompleteErrorFlag As Boolean = True
            Dim axisX As Line = Nothing
            Dim axisY As Line = Nothing
            Dim originPt As XYZ = Nothing
            Dim vectorX As XYZ = Nothing
            Dim vectorY As XYZ = Nothing
            Dim xRef As Double = 0
            Dim yRef As Double = 0
            Dim xyzRef As String = "平面图"
            Dim struAxisInfo As MTJClass.AxisInformation = New MTJClass.AxisInformation
            ' Stays True until the first face yields a coordinate frame; after that, struAxisInfo
            ' is kept and reused for every later face.
            Dim allInSelFaceCircle As Boolean = True

            ' The branch is chosen by the type of faces.Item(0), the first entry of this
            ' zero-based list. The non-planar branch below also works on faces.Item(0).
            If TypeOf faces.Item(0) Is PlanarFace Then
                ' Declared outside the face loop, so candidates from every graphic of every face
                ' pile into this one list, unlike GetQQIntersectArea, which starts a fresh list
                ' per graphic.
                Dim areaGraphyWithHoleList As List(Of BasicOverObjClass1) = Nothing
                Dim arrGraphyWithHole As GraphicsWithHole() = Nothing
                ' Walks all faces, although only faces.Item(0) was type-checked before entering
                ' this branch.
                For Each curFaceMod As Face In faces
                    Dim IsTopOrBottomFace As Boolean = False
                    If Math.Abs(curFaceMod.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFaceMod.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        IsTopOrBottomFace = True
                    End If
                    If allInSelFaceCircle Then
                        ' A frame failure on the first face ends the method before any total
                        ' changes or AddErrorInfo runs; later faces never call
                        ' GetRelativeCoordinate.
                        If Not CalcGeometry3D.GetRelativeCoordinate(curFaceMod, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then
                            Exit Sub
                        Else
                            struAxisInfo.axisX = axisX
                            struAxisInfo.axisY = axisY
                            struAxisInfo.originPt = originPt
                            struAxisInfo.vectorX = vectorX
                            struAxisInfo.vectorY = vectorY
                            struAxisInfo.yRef = yRef
                            struAxisInfo.xRef = xRef
                            struAxisInfo.xyzRef = xyzRef
                            allInSelFaceCircle = False
                        End If
                    End If
                    ' Reset for each face so that a failed transform on this face leaves Nothing
                    ' and triggers the exit below, instead of reusing the previous face's
                    ' graphics.
                    arrGraphyWithHole = Nothing
                    If IsTopOrBottomFace Then
                        CalcTransform.TransformFaceToAreaGraphy(curFaceMod, arrGraphyWithHole)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFaceMod, struAxisInfo, arrGraphyWithHole)
                    End If
                    If arrGraphyWithHole Is Nothing Then
                        ' Any face whose transform yields Nothing ends the whole method and
                        ' discards candidates from earlier faces. No total has changed yet, since
                        ' areas are summed only after the loop, and AddErrorInfo is skipped.
                        Exit Sub
                    Else
                        For Each itemGra As GraphicsWithHole In arrGraphyWithHole
                            ' Tags here differ from GetQQIntersectArea: 1 Pole, 2 TWall, 3 Girder,
                            ' 4 Board, 5 QWall, 6 JBQ, 7 QFG, 8 CT, 9 MCD. They match the Select
                            ' Case below, so the two methods' numberings must not be mixed when
                            ' editing either one.
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterPoleSolidListArr, colInterPoleSolidListArr, struAxisInfo, 1, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterTWallSolidListArr, colInterTWallSolidListArr, struAxisInfo, 2, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterGirderSolidListArr, colInterGirderSolidListArr, struAxisInfo, 3, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterBoardSolidListArr, colInterBoardSolidListArr, struAxisInfo, 4, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterQWallSolidListArr, colInterQWallSolidListArr, struAxisInfo, 5, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterJBQSolidListArr, colInterJBQSolidListArr, struAxisInfo, 6, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterQFGSolidListArr, colInterQFGSolidListArr, struAxisInfo, 7, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterCTSolidListArr, colInterCTSolidListArr, struAxisInfo, 8, areaGraphyWithHoleList)
                            GetAreaGraphyParam(itemGra, curFaceMod, IsTopOrBottomFace, noInterMCDSolidListArr, colInterMCDSolidListArr, struAxisInfo, 9, areaGraphyWithHoleList)
                        Next
                    End If
                Next
                ' With no candidates there is nothing to resolve, so the method stops here without
                ' touching totals and without calling AddErrorInfo.
                If areaGraphyWithHoleList Is Nothing OrElse areaGraphyWithHoleList.Count = 0 OrElse arrGraphyWithHole Is Nothing Then
                    Exit Sub
                End If
                ' All faces are projected into the first face's frame, so the overlap objects
                ' gathered from every face are resolved once, against the last face's graphics.
                For Each itemGra As GraphicsWithHole In arrGraphyWithHole
                    Dim graphicModel As BasicOverObjClass1 = New BasicOverObjClass1
                    ' Priority 0 lies outside the tags 1 to 9, so an output item carrying it would
                    ' add to no total.
                    graphicModel.priority = 0  '保证每个TrussWallGraphy只有一个OVERlAP
                    graphicModel.obj = itemGra
                    Dim allOvercurvesOut As List(Of BasicOverObjClass) = Nothing
                    ' The whole accumulated candidate list is passed again for each graphic,
                    ' rather than being split between graphics.
                    GetModuleOverObj(graphicModel, areaGraphyWithHoleList, allOvercurvesOut)   '得到面与各个板洞口的OverObject
                    If allOvercurvesOut Is Nothing OrElse allOvercurvesOut.Count = 0 Then
                        Continue For
                    Else
                        For Each overcurve As BasicOverObjClass In allOvercurvesOut
                            ' For example, outJBQArea = 0 on entry plus two priority-6 pieces of
                            ' 0.4 and 0.6 leaves 1.0. Incoming values are kept and added to, and a
                            ' priority outside 1 to 9 adds nothing.
                            Dim curArea As Double = overcurve.obj.CalcArea
                            Select Case overcurve.priority
                                Case 1   '属于柱
                                    outPoleArea += curArea
                                Case 2   '属于LW
                                    outTWallArea += curArea
                                Case 3   '属于TZ
                                    outGirderArea += curArea
                                Case 4   '属于Board
                                    outBoardArea += curArea
                                Case 5   '属于WALL
                                    outQWallArea += curArea
                                Case 6  '属于JBQ
                                    outJBQArea += curArea
                                Case 7 '属于QFG
                                    outQFGArea += curArea
                                Case 8  '属于CT
                                    outCTArea += curArea
                                Case 9  '属于MCD
                                    outMCDArea += curArea
                            End Select
                            ' Same duplicate-key guard as in GetQQIntersectArea: one entry per id,
                            ' whether the id repeats within this call or was added by an earlier
                            ' one.
                            If Not col3DCheckId.Contains(overcurve.id.ToString) Then
                                col3DCheckId.Add(overcurve.id, overcurve.id.ToString)
                            End If
                        Next
                    End If
                Next
            Else
                ' Non-planar case: only the first face is used, with the same GetInterSolid and
                ' GetNeedSubArea sequence as GetQQIntersectArea.
                Dim curFaceMod As Face = faces.Item(0)
                If isFaceCompleteErrorFlag Then
                    colInterPoleSolidList = GetInterSolid(colInterPole, accurSolid, virtualVoids, False)
                    colInterTWallSolidList = GetInterSolid(colInterTWall, accurSolid, virtualVoids, False)
                    colInterGirderSolidList = GetInterSolid(colInterGirder, accurSolid, virtualVoids, False)
                    colInterBoardSolidList = GetInterSolid(colInterBoard, accurSolid, virtualVoids, False)
                    colInterQWallSolidList = GetInterSolid(colInterQWall, accurSolid, virtualVoids, False)
                    colInterJBQSolidList = GetInterSolid(colInterJBQ, accurSolid, virtualVoids, False)
                    colInterQFGSolidList = GetInterSolid(colInterQFG, accurSolid, virtualVoids, False)
                    colInterCTSolidList = GetInterSolid(colInterCT, accurSolid, virtualVoids, False)
                    colInterMCDSolidList = GetInterSolid(colInterMCD, accurSolid, virtualVoids, False)
                    isFaceCompleteErrorFlag = False
                End If
                ' Each category's GetNeedSubArea result for the first face is added onto its
                ' total; no ids are recorded in col3DCheckId on this path.
                outPoleArea += GetNeedSubArea(curFaceMod, colInterPoleSolidList, True)
                outTWallArea += GetNeedSubArea(curFaceMod, colInterTWallSolidList, True)
                outGirderArea += GetNeedSubArea(curFaceMod, colInterGirderSolidList, True)
                outBoardArea += GetNeedSubArea(curFaceMod, colInterBoardSolidList, True)
                outQWallArea += GetNeedSubArea(curFaceMod, colInterQWallSolidList, True)
                outJBQArea += GetNeedSubArea(curFaceMod, colInterJBQSolidList, True)
                outQFGArea += GetNeedSubArea(curFaceMod, colInterQFGSolidList, True)
                outCTArea += GetNeedSubArea(curFaceMod, colInterCTSolidList, True)
                outMCDArea += GetNeedSubArea(curFaceMod, colInterMCDSolidList, True)
            End If

            '添加cad格式报错信息
            AddErrorInfo(curEle, virtualVoids, calcItem)
        End If
    End Sub
#End Region
End Class
