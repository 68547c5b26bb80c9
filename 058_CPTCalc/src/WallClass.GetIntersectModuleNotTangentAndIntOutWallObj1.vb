' Measures how a component's solid and faces meet the pole, wall, girder, QFG, CT, LB and board
' member groups around it, and trims a wall's IntOut line to the walls that join it. The volume
' overloads intersect the current solid with each group in turn and pass one shared id collection
' to AddErrorInfo at the end. The face method splits each group into check and avoid solids,
' projects every face to 2D, tags overlapping pieces with a per-group priority code and sums their
' areas by that code. GetIntOutWallObj1 reads colWall, which InitIntersectComponent resets to an
' empty collection, and OrderCountItem moves two fixed count items to the front.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Analysis
Imports GraphicsMathLib.ComponentMath
Imports Autodesk.Revit.UI
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' When every group is Nothing or empty the method returns before touching the ByRef outputs,
    ''' so callers keep whatever values they passed in; otherwise each output is overwritten, not
    ''' added to, by the GetIntersectVolume result for its own group.
    ''' </summary>
    Public Sub GetTLBIntersectVolume(ByVal curSolid As Solid, ByVal colInterPole As Collection, ByVal colInterWall As Collection, ByVal colInterQFG As Collection, ByVal colInterLB As Collection,
                                     ByRef outPoleVol As Double, ByRef outWallVol As Double, ByRef outQFGVol As Double, ByRef outLBVol As Double, ByVal calcItem As String)
        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso (colInterQFG Is Nothing OrElse colInterQFG.Count = 0) AndAlso
            (colInterLB Is Nothing OrElse colInterLB.Count = 0) Then Return
        Dim intersolid As Solid = curSolid
        '剪切体与周边柱，墙交集
        Dim interEleId As New Collection
        ' The same interEleId collection goes into every call and then to AddErrorInfo, so
        ' whatever any group adds to it is reported together under calcItem.
        outPoleVol = GetIntersectVolume(colInterPole, intersolid, interEleId, False)
        outWallVol = GetIntersectVolume(colInterWall, intersolid, interEleId, False)
        outQFGVol = GetIntersectVolume(colInterQFG, intersolid, interEleId, False)
        outLBVol = GetIntersectVolume(colInterLB, intersolid, interEleId, False)

        AddErrorInfo(curEle, interEleId, calcItem)

    End Sub
    ''' <summary>
    ''' Same flow as the shorter overload with girder and CT groups added; an early return again
    ''' leaves all six ByRef outputs unchanged.
    ''' </summary>
    Public Sub GetTLBIntersectVolume(ByVal curSolid As Solid, ByVal colInterPole As Collection, ByVal colInterWall As Collection, ByVal colInterGirder As Collection, ByVal colInterQFG As Collection, ByVal colInterCT As Collection,
                                     ByVal colInterLB As Collection,
                                     ByRef outPoleVol As Double, ByRef outWallVol As Double, ByRef outGirderVol As Double, ByRef outQFGVol As Double, ByRef outCTVol As Double, ByRef outLBVol As Double, ByVal calcItem As String)
        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso (colInterQFG Is Nothing OrElse colInterQFG.Count = 0) AndAlso
         (colInterCT Is Nothing OrElse colInterCT.Count = 0) AndAlso
         (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso
            (colInterLB Is Nothing OrElse colInterLB.Count = 0) Then Return
        Dim intersolid As Solid = curSolid
        '剪切体与周边柱，墙交集
        Dim interEleId As New Collection
        outPoleVol = GetIntersectVolume(colInterPole, intersolid, interEleId, False)
        outWallVol = GetIntersectVolume(colInterWall, intersolid, interEleId, False)
        outGirderVol = GetIntersectVolume(colInterGirder, intersolid, interEleId, False)
        outQFGVol = GetIntersectVolume(colInterQFG, intersolid, interEleId, False)
        outCTVol = GetIntersectVolume(colInterCT, intersolid, interEleId, False)
        outLBVol = GetIntersectVolume(colInterLB, intersolid, interEleId, False)

        AddErrorInfo(curEle, interEleId, calcItem)

    End Sub

    ''' <summary>
    ''' 计算山墙，外墙/内墙，梁与当前构件的交集面
    ''' </summary>
    Public Sub GetIntersectModuleNotTangent(ByVal curSolid As Solid, ByVal colFace As Collection, ByVal colInterPole As Collection, ByVal colInterWall As Collection, ByVal colInterGirder As Collection, ByVal colInterBoard As Collection,
                                                              ByVal colInterLB1 As Collection, ByVal colInterLB2 As Collection, ByVal colInterQFG As Collection, ByVal colInterCt As Collection, ByRef outPoleArea As Double, ByRef outWallArea As Double,
                                                              ByRef outGirderArea As Double, ByRef outBoardArea As Double, ByRef outLBArea As Double, ByRef outQFGArea As Double,
                                                              ByRef outCtArea As Double,
                                                              ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' A Nothing face collection ends the method at once, before AddErrorInfo; an empty one
        ' still runs the solid splitting and AddErrorInfo but adds no area.
        If colFace Is Nothing Then Return
        ' The area outputs are only ever increased with +=, so the caller must set them (normally
        ' to zero) before calling, and this early return leaves them as they were.
        If (colInterPole Is Nothing OrElse colInterPole.Count = 0) AndAlso (colInterWall Is Nothing OrElse colInterWall.Count = 0) AndAlso (colInterGirder Is Nothing OrElse colInterGirder.Count = 0) AndAlso (colInterBoard Is Nothing OrElse colInterBoard.Count = 0) AndAlso
            (colInterLB1 Is Nothing OrElse colInterLB1.Count = 0) AndAlso (colInterLB2 Is Nothing OrElse colInterLB2.Count = 0) AndAlso (colInterCt Is Nothing OrElse colInterCt.Count = 0) AndAlso (colInterQFG Is Nothing OrElse colInterQFG.Count = 0) Then Return

        Dim intersolid As Solid = curSolid
        Dim interEleId As New Collection
        '剪切体与周边柱，墙交集
        Dim checkPole As New List(Of SolidInfo)
        Dim avoidPole As New List(Of SolidInfo)
        ' Each group gets its own check/avoid pair so that the pieces found later can be credited
        ' back to that group through its priority code.
        GetInterAndDiffSolid(intersolid, colInterPole, checkPole, avoidPole, interEleId, False)

        Dim checkWall As New List(Of SolidInfo)
        Dim avoidWall As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterWall, checkWall, avoidWall, interEleId, False)

        Dim checkGirder As New List(Of SolidInfo)
        Dim avoidGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterGirder, checkGirder, avoidGirder, interEleId, False)

        Dim checkBoard As New List(Of SolidInfo)
        Dim avoidBoard As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterBoard, checkBoard, avoidBoard, interEleId, False)

        Dim checkLB1 As New List(Of SolidInfo)
        Dim avoidLB1 As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterLB1, checkLB1, avoidLB1, interEleId, False)

        Dim checkLB2 As New List(Of SolidInfo)
        Dim avoidLB2 As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterLB2, checkLB2, avoidLB2, interEleId, False)

        Dim checkQFG As New List(Of SolidInfo)
        Dim avoidQFG As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterQFG, checkQFG, avoidQFG, interEleId, False)

        Dim checkCT As New List(Of SolidInfo)
        Dim avoidCT As New List(Of SolidInfo)
        GetInterAndDiffSolid(intersolid, colInterCt, checkCT, avoidCT, interEleId, False)

        Dim axisXF As Line = Nothing
        Dim axisYF As Line = Nothing
        Dim originPtF As XYZ = Nothing
        Dim vectorXF As XYZ = Nothing
        Dim vectorYF As XYZ = Nothing
        Dim yRefF As Double = 0
        Dim xRefF As Double = 0
        ' The text from resource 6834 is passed to GetRelativeCoordinate and also stored as xyzRef
        ' on the axis information.
        Dim pointMark As String = cptChinese.GetChineseVal(6834)
        ' One axisInfoF object serves every face: its fields are overwritten each time
        ' GetRelativeCoordinate succeeds, and yRef and xRef are always 0 because yRefF and xRefF
        ' are never changed.
        Dim axisInfoF As New MTJClass.AxisInformation
        For Each objF As Face In colFace

            Dim isLengthFace As Boolean = False
            ' The normal is sampled at face parameter (0.5, 0.5); a Z component within PRECISION
            ' of +1 or -1 marks the face as horizontal, e.g. a normal of (0, 0, -1) gives |-1 + 1|
            ' = 0. Horizontal faces are projected without the axis information, all others with
            ' it.
            If Math.Abs(objF.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(objF.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isLengthFace = True
            End If

            ' A face whose local coordinate system cannot be built is skipped entirely and adds no
            ' area.
            If CalcGeometry3D.GetRelativeCoordinate(objF, axisXF, axisYF, originPtF, vectorXF, vectorYF, pointMark) Then
                axisInfoF.axisX = axisXF
                axisInfoF.axisY = axisYF
                axisInfoF.originPt = originPtF
                axisInfoF.vectorX = vectorXF
                axisInfoF.vectorY = vectorYF
                axisInfoF.yRef = yRefF
                axisInfoF.xRef = xRefF
                axisInfoF.xyzRef = pointMark

                Dim areaGraphyF() As GraphicsWithHole = Nothing
                If isLengthFace Then
                    '先求面在平面坐标系下的投影
                    CalcTransform.TransformFaceToAreaGraphy(objF, areaGraphyF)
                Else
                    '先求面在平面坐标系下的正投影
                    CalcTransform.TransformFaceToAreaGraphy(objF, axisInfoF, areaGraphyF)
                End If

                ' No projected region means the face contributes nothing.
                If areaGraphyF Is Nothing Then Continue For
                For Each ag As GraphicsWithHole In areaGraphyF
                    Dim objColF As List(Of BasicOverObjClass1) = Nothing
                    ' Every call appends into the same objColF under its group code: 1 pole, 2
                    ' wall, 3 girder, 4 board, 5 LB1 and LB2, 6 QFG, 7 CT. Both LB groups share
                    ' code 5, so their areas end up together in outLBArea; the LB2 call uses the
                    ' overload without a check list.
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidPole, checkPole, axisInfoF, 1, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidWall, checkWall, axisInfoF, 2, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidGirder, checkGirder, axisInfoF, 3, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidBoard, checkBoard, axisInfoF, 4, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidLB1, checkLB1, axisInfoF, 5, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidLB2, axisInfoF, 5, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidQFG, checkQFG, axisInfoF, 6, objColF)
                    GetAreaGraphyParam(ag, objF, isLengthFace, avoidCT, checkCT, axisInfoF, 7, objColF)

                    ' A region that no group overlaps is skipped before the more costly overlap
                    ' step.
                    If objColF Is Nothing OrElse objColF.Count = 0 Then Continue For
                    '需要对objAg2D进行运算，将objAg2所在的构件全部纳入，同时附带交集运算
                    Dim curBascObj As New BasicOverObjClass1
                    curBascObj.priority = 0 '不重要
                    curBascObj.obj = ag
                    Dim objColF2 As List(Of BasicOverObjClass) = Nothing
                    GetModuleOverObj(curBascObj, objColF, objColF2)
                    If objColF2 Is Nothing OrElse objColF2.Count = 0 Then Continue For
                    For Each objF2 In objColF2
                        ' Each returned piece's area goes to the output matching its code; a code
                        ' outside 1 to 7, such as the region's own 0, is counted nowhere.
                        Dim curBascrea As Double = objF2.obj.CalcArea
                        Select Case objF2.priority
                            Case 1
                                outPoleArea += curBascrea
                            Case 2
                                outWallArea += curBascrea
                            Case 3
                                outGirderArea += curBascrea
                            Case 4
                                outBoardArea += curBascrea
                            Case 5
                                outLBArea += curBascrea
                            Case 6
                                outQFGArea += curBascrea
                            Case 7
                                outCTArea += curBascrea
                        End Select
                        ' col3DCheckId must already exist, since Contains is called on it
                        ' directly; keying by the id string records an element only once even when
                        ' it overlaps several faces or regions.
                        If col3DCheckId.Contains(objF2.id.ToString) = False Then
                            col3DCheckId.Add(objF2.id, objF2.id.ToString)
                        End If
                    Next
                Next

            Else
                Continue For
            End If
        Next
        ' Error information is added only after every face has been processed, using the ids
        ' gathered while splitting the solids.
        AddErrorInfo(curEle, interEleId, calcItem)

    End Sub


    ''' <summary>
    ''' Finds the walls that share the current wall's begin or end point, picks one wall at each end
    ''' by comparing angles, and rebuilds the IntOut line between the offset intersection points.
    ''' When neither end yields a point, IntOut is returned unchanged.
    ''' </summary>
    Public Function GetIntOutWallObj1(ByVal wall As Wall, ByVal IntOut As CadLib.GraphicsBlock) As CadLib.GraphicsBlock
        ' This call runs before colWall is tested; if colWall is then Nothing or empty, IntOut
        ' comes back as passed in.
        Elevation.GetElementElevationID(PubModule.m_doc, wall)
        If colWall Is Nothing OrElse colWall.Count = 0 Then Return IntOut

        '首先，判断墙的偏移情况
        Dim absoluteUDHeight0 = 0
        Dim absoluteUDHeight1 = 0
        ' The two absolute heights of the current wall form the range that each neighbour's own
        ' range must cross to be considered.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, absoluteUDHeight0, absoluteUDHeight1)

        Dim curWallOffset = absoluteUDHeight0
        Dim curOldWallOffset = absoluteUDHeight1
        '然后分别处理丁字墙情况（外墙/内墙）和一字墙情况（外墙）
        Dim curInterSects As New Collection
        Dim curLengthList As New Collection, curTWallList As New Collection
        Dim colCentlWall As New Collection, colCentrlLength As New Collection, colCentrlWallInput As New Collection
        '先获取墙的UD坐标
        Dim CurIntPaintOutGraphy As CadLib.GraphicsBlock = _
            ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, wall)
        ' Half of this thickness is the current wall's offset when the intersection points are
        ' computed.
        Dim curPlyThk As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)
        Dim LineBeg As New CadLib.PointDouble, LineEnd As New CadLib.PointDouble
        CurIntPaintOutGraphy.GetBegEndPoint(LineBeg, LineEnd)

        Dim curDetailWallUD_beg As New CadLib.PointDouble, curDetailWallUD_end As New CadLib.PointDouble
        IntOut.GetBegEndPoint(curDetailWallUD_beg, curDetailWallUD_end)
        ' A T wall only considers other T walls; any other wall also accepts Q walls and walls
        ' that pass IsMWall.
        Dim isCurWallTWall As Boolean = IsTWall(wall)
        If Not colWall Is Nothing AndAlso colWall.Count > 0 Then
            Dim curj As New Judgement
            For nn As Integer = 1 To colWall.Count
                If IsTWall(colWall(nn)) OrElse IsQWall(colWall(nn)) OrElse curj.IsMWall(PubModule.m_doc, colWall(nn)) Then

                    If isCurWallTWall AndAlso Not IsTWall(colWall(nn)) Then Continue For
                    Dim nnNewWallOffset = 0
                    Dim nnOldWallOffset = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, colWall(nn), nnNewWallOffset, nnOldWallOffset)
                    ' The tolerance of 0 means the height ranges are compared with no allowance.
                    If BaseGraphy.IsCross(curWallOffset, curOldWallOffset, nnNewWallOffset, nnOldWallOffset, 0) Then
                        Dim curGrp As CadLib.GraphicsBlock = Nothing
                        curGrp = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, colWall(nn))
                        If curGrp Is Nothing Then Continue For
                        Dim nnLineBeg As New CadLib.PointDouble, nnLineEnd As New CadLib.PointDouble
                        curGrp.GetBegEndPoint(nnLineBeg, nnLineEnd)

                        ' Parallel neighbours are ignored. A neighbour touching LineBeg goes into
                        ' the begin lists, and one touching LineEnd goes into the end lists; the
                        ' three lists for each side are filled together, so their indexes stay
                        ' aligned. The angle is measured at the shared point, between the current
                        ' wall's far end and the neighbour's far end. Because of the ElseIf chain,
                        ' the begin-point tests win when more than one matches.
                        If GraphicsMathLib.ComponentMath.IsParallel(LineBeg, LineEnd, nnLineBeg, nnLineEnd) = False Then
                            If GraphicsMathLib.ComponentMath.IsSamePoint(nnLineBeg, LineBeg) Then
                                curInterSects.Add(curGrp)
                                Dim curAngle As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineEnd, nnLineEnd, LineBeg)
                                curLengthList.Add(curAngle)
                                curTWallList.Add(colWall(nn))
                            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(nnLineEnd, LineBeg) Then
                                curInterSects.Add(curGrp)
                                Dim curAngle As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineEnd, nnLineBeg, LineBeg)
                                curLengthList.Add(curAngle)
                                curTWallList.Add(colWall(nn))
                            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(nnLineBeg, LineEnd) Then
                                colCentlWall.Add(curGrp)
                                Dim curAngle As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineBeg, nnLineEnd, LineEnd)
                                colCentrlLength.Add(curAngle)
                                colCentrlWallInput.Add(colWall(nn))
                            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(nnLineEnd, LineEnd) Then
                                colCentlWall.Add(curGrp)
                                Dim curAngle As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineBeg, nnLineBeg, LineEnd)
                                colCentrlLength.Add(curAngle)
                                colCentrlWallInput.Add(colWall(nn))
                            End If
                        End If
                    End If
                End If
            Next
        Else
            curInterSects = Nothing : curLengthList = Nothing : curTWallList = Nothing : colCentlWall = Nothing : colCentrlLength = Nothing : colCentrlWallInput = Nothing
            Return IntOut
        End If
        '排序，最小值为边界起点，最大值为边界终点，然后需要知道最大值与最小值对应的线段，然后取对应线段的裁切线，获取交点，若最大值或最小值不存在，则不包含边界点，只能选用最大值或最小值

        Dim LineIntOutBeg As New CadLib.PointDouble
        ' Midpoint of the IntOut line, used as the reference direction when the angles are
        ' compared.
        Dim zhongdian As New CadLib.PointDouble((curDetailWallUD_beg.X + curDetailWallUD_end.X) / 2, (curDetailWallUD_beg.Y + curDetailWallUD_end.Y) / 2)

        If curLengthList.Count > 0 Then
            ' Despite its name, curDistance is the angle at LineBeg between LineEnd and the
            ' midpoint, and it is compared only with the first candidate. Example: with candidate
            ' angles 90 and 30 and a midpoint angle of 10, 10 < 90 picks the smallest angle (the
            ' 30 wall); with a midpoint angle of 120, the largest angle (the 90 wall) is picked
            ' and isDatou becomes True.
            Dim curDistance As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineEnd, zhongdian, LineBeg)
            Dim beg As CadLib.GraphicsBlock = Nothing
            Dim row As Autodesk.Revit.DB.Element = Nothing

            Dim isDatou As Boolean = False
            Dim LBT As Double
            If curDistance < curLengthList(1) Then
                isDatou = False '小头朝里
                Dim curMin As Double = Double.MaxValue

                For n As Integer = 1 To curLengthList.Count
                    If curLengthList(n) < curMin Then
                        curMin = curLengthList.Item(n)
                        beg = curInterSects.Item(n)
                        row = curTWallList(n)
                    End If
                Next
            Else
                isDatou = True
                Dim curMax As Double = Double.MinValue
                For n As Integer = 1 To curLengthList.Count
                    If curLengthList(n) > curMax Then
                        curMax = curLengthList.Item(n)
                        beg = curInterSects.Item(n)
                        row = curTWallList(n)
                    End If
                Next
            End If


            LBT = 0
            ' LBT is half the chosen wall's thickness, or 0 if no wall was chosen.
            If Not (row Is Nothing) Then LBT = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, row) / 2
            If isDatou Then
                ' isDatou only swaps which graphic, with its half thickness, is passed first to
                ' GetTowGraphyIntOutPt.
                LineIntOutBeg = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(beg, LBT, CurIntPaintOutGraphy, curPlyThk / 2, Nothing)
            Else
                LineIntOutBeg = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(CurIntPaintOutGraphy, curPlyThk / 2, beg, LBT, Nothing)
            End If
        End If
        Dim LineIntOutEnd As New CadLib.PointDouble
        '2因为情况相反
        If colCentrlLength.Count > 0 Then
            Dim liantoufangxiang As Boolean = False
            ' Mirror of the begin side, with LineBeg and LineEnd swapped so that the angle is
            ' measured at LineEnd.
            Dim curDistance As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(LineBeg, zhongdian, LineEnd)
            Dim beg As CadLib.GraphicsBlock = Nothing
            Dim row As Autodesk.Revit.DB.Element = Nothing
            Dim LBT As Double
            If curDistance < colCentrlLength.Item(1) Then
                liantoufangxiang = False '小头朝里
                Dim curMin As Double = Double.MaxValue

                For n As Integer = 1 To colCentrlLength.Count
                    If colCentrlLength(n) < curMin Then
                        curMin = colCentrlLength.Item(n)
                        beg = colCentlWall.Item(n)
                        row = colCentrlWallInput.Item(n)
                    End If
                Next
            Else
                liantoufangxiang = True
                Dim curMax As Double = Double.MinValue
                For n As Integer = 1 To colCentrlLength.Count
                    If colCentrlLength(n) > curMax Then
                        curMax = colCentrlLength.Item(n)
                        beg = colCentlWall.Item(n)
                        row = colCentrlWallInput.Item(n)
                    End If
                Next
            End If

            LBT = 0
            If Not (row Is Nothing) Then LBT = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, row) / 2
            If liantoufangxiang Then
                LineIntOutEnd = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(beg, LBT, CurIntPaintOutGraphy, curPlyThk / 2, Nothing)
            Else
                LineIntOutEnd = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(CurIntPaintOutGraphy, curPlyThk / 2, beg, LBT, Nothing)
            End If
        End If

        '变换边界线，首先变换起点，与终点，若返回Nothing，则为传入点值，如果都输出Nothing，则新边界线即为输入边界线
        If GraphicsMathLib.ComponentMath.IsPtDblNothing(LineIntOutBeg) AndAlso GraphicsMathLib.ComponentMath.IsPtDblNothing(LineIntOutEnd) Then
            ' If a side found no joining wall, its point stays as constructed above, and
            ' IsPtDblNothing decides whether it counts as absent.
            Return IntOut
        End If
        ' With only one new point, the line keeps whichever IntOut endpoint lies farther from it.
        ' Example: if the distance from the IntOut begin point to LineIntOutEnd is 5 and from the
        ' IntOut end point is 1, then 5 > 1 and the result runs from the IntOut begin point to
        ' LineIntOutEnd.
        If GraphicsMathLib.ComponentMath.IsPtDblNothing(LineIntOutBeg) Then
            Dim X As Double = GraphicsMathLib.ComponentMath.CalcDistance(curDetailWallUD_beg, LineIntOutEnd)
            Dim Y As Double = GraphicsMathLib.ComponentMath.CalcDistance(curDetailWallUD_end, LineIntOutEnd)
            If X > Y Then
                curInterSects = Nothing : curLengthList = Nothing : curTWallList = Nothing : colCentlWall = Nothing : colCentrlLength = Nothing : colCentrlWallInput = Nothing
                Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(curDetailWallUD_beg, LineIntOutEnd)
            Else
                curInterSects = Nothing : curLengthList = Nothing : curTWallList = Nothing : colCentlWall = Nothing : colCentrlLength = Nothing : colCentrlWallInput = Nothing
                Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(curDetailWallUD_end, LineIntOutEnd)
            End If
        ElseIf GraphicsMathLib.ComponentMath.IsPtDblNothing(LineIntOutEnd) Then
            Dim X As Double = GraphicsMathLib.ComponentMath.CalcDistance(curDetailWallUD_beg, LineIntOutBeg)
            Dim Y As Double = GraphicsMathLib.ComponentMath.CalcDistance(curDetailWallUD_end, LineIntOutBeg)
            If X > Y Then
                curInterSects = Nothing : curLengthList = Nothing : curTWallList = Nothing : colCentlWall = Nothing : colCentrlLength = Nothing : colCentrlWallInput = Nothing
                Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(curDetailWallUD_beg, LineIntOutBeg)
            Else
                curInterSects = Nothing : curLengthList = Nothing : curTWallList = Nothing : colCentlWall = Nothing : colCentrlLength = Nothing : colCentrlWallInput = Nothing
                Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(curDetailWallUD_end, LineIntOutBeg)
            End If
        Else
            ' With both points found, the result depends only on them and no longer on IntOut's
            ' endpoints.
            Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(LineIntOutBeg, LineIntOutEnd)
        End If
    End Function


    ''' <summary>
    ''' Replaces every member-group collection and both RFQ lists with new empty ones, dropping
    ''' anything gathered before; colWall set here is the collection GetIntOutWallObj1 reads.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colYZZ = New Collection
        colYZL = New Collection
        colYZQ = New Collection
        colYZNEQ = New Collection
        colYZB = New Collection
        colYZYTB = New Collection
        colYZKTB = New Collection
        colYZLT = New Collection
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colPole = New Collection
        colKQPole = New Collection

        colFloor = New Collection '需要计算重叠体积
        colWall = New Collection
        colJBQ = New Collection
        colTwall = New Collection
        colQwall = New Collection
        colGirder = New Collection
        colCT = New Collection
        colQFGC = New Collection

        colQL = New Collection
        colFL = New Collection
        colGL = New Collection
        colLB = New Collection
        colLB1 = New Collection
        colLB2 = New Collection
        colHJD = New Collection
        colMCD = New Collection
        colMC = New Collection
        colHole = New Collection
        colDTJB = New Collection
        colMtj = New Collection
        colMQ = New Collection
        colWQM = New Collection
        colYX = New Collection
        colLJY = New Collection
        colBJY = New Collection
        colXG = New Collection
        colZM = New Collection
        colZD = New Collection
        colDLJC = New Collection
        colTXJC = New Collection
        colSBJC = New Collection
        colTYTG = New Collection
        colJSJ = New Collection
        colJCL = New Collection
        colStairsLanding = New Collection
        colStairs = New Collection


        colRFQPole = New List(Of PoleInfo)
        colRFQGirder = New List(Of GirderInfo)

    End Sub

    ''' <summary>
    ''' Rebuilds the count items so that two fixed entries come first, followed by the remaining
    ''' items in their original order with duplicates dropped.
    ''' </summary>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then Exit Sub
        '需要重新排序统计项，将2D范围内的物件放置在最前面
        Dim colOrderItem As New Collection
        ' The two fixed entries, from resources 35710 and 35722, are always added, even if
        ' countItem lacks them. Example: {A, text 35722, B} becomes {text 35710, text 35722, A,
        ' B}.
        colOrderItem.Add(cptChinese.GetChineseVal(35710), cptChinese.GetChineseVal(35710))
        colOrderItem.Add(cptChinese.GetChineseVal(35722), cptChinese.GetChineseVal(35722))
        For Each item As String In countItem
            ' Each item is also its own key, so any repeat of an item already present, including
            ' the two fixed ones, is skipped.
            If colOrderItem.Contains(item) = False Then
                colOrderItem.Add(item, item)
            End If
        Next
        ' The ByRef argument is pointed at the new collection; the caller's original collection
        ' object is left unchanged.
        countItem = colOrderItem
    End Sub
End Class
