' Works out wall-decoration quantities: the side strips of girders that fall on a wall face, the
' parts of a wall-face element covered by steps, ramps and a third kind of crossing element, and
' the per-wall parameters of the wainscot band. GetGirderArea calls GirderKJPoleAndBiggerLen to
' take off the length that columns cover. GetQQArea and GetQQParam work alone and report through
' ByRef arguments. All methods lean on shared class state such as m_doc, m_app, lineDecoUpHeight,
' lineDecoDownHeight, colPole, colMCD, tjxHeight and curEle, so those must be set before any call.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.Math

Imports CADLib
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib
Imports Geometry
Imports Geometry3D
Imports DevExpress.XtraEditors
Imports MTJClass
Imports Grialib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    '######洞口条件（立方米）#####
    '######洞口条件（立方米）#####

    '######墙面找平干挂高度#####

    '######墙面找平干挂高度#####
    '######桩间墙高度#####
    '######墙裙高度高度#####
    '柱
    '墙上立板
    '墙面吸音体
    '台阶
    '坡道
    ''' <summary>
    ''' Sums the side-face strip of each crossing girder that lies on this wall face, in square
    ''' millimetres, and appends one "length*width+" term per girder to formula. Returns 0 for no
    ''' line, an arc line or no girders. Girders already in colAddBottomGirder are skipped, and each
    ''' girder counted here is added to it, so callers sharing the collection count a girder at most
    ''' once.
    ''' </summary>
    Private Function GetGirderArea(ByVal colCrossGirder As Collection, ByVal Obj As GraphicsBlock, ByVal wallElem As Element, ByRef formula As String, ByRef colAddBottomGirder As Collection) As Double
        If Obj Is Nothing Then
            Return 0
        End If
        If TypeOf Obj Is ArcBlock Then
            Return 0
        End If
        Dim finalArea As Double = 0
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return 0
        End If

        ' The vertical band that girders are tested against comes from the class fields
        ' lineDecoUpHeight and lineDecoDownHeight, not from the wall element itself.
        Dim wallBottom As Integer = 0
        Dim wallTop As Integer = 0
        '墙面找平干挂的下沿
        wallBottom = lineDecoUpHeight
        '墙面找平干挂的上沿
        wallTop = lineDecoDownHeight
        ' CurWallGraphy is the plan outline used for the overlap test, and curWallLenX is the wall
        ' thickness by type, used below to tell which side of the wall a girder sits on.
        Dim CurWallGraphy As GraphicsBlock = GetWallGraphy(wallElem)
        Dim curWallLenX As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
        Dim begWallPt As PointDouble = Nothing
        Dim endWallPt As PointDouble = Nothing
        ' The wall's location-line end points are the reference for measuring how far each girder
        ' lies from the wall centre.
        MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem).GetBegEndPoint(begWallPt, endWallPt)
        For Each ele As Element In colCrossGirder

            ' The collection is keyed by the girder id, so this check also keeps the Add at the
            ' end of the loop from meeting a duplicate key.
            If colAddBottomGirder.Contains(ele.Id.IntegerValue) Then
                Continue For
            End If

            Dim girderBottom As Integer = 0
            Dim girderTop As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, girderBottom, girderTop)
            Dim girderUP As Integer = girderTop
            Dim girderDown As Integer = girderBottom
            '梁宽没用到
            If IsCross(wallBottom, wallTop, girderUP, girderDown) Then
                Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(ele)
                If IsOverGraphy(CurWallGraphy, girderAreaObj) Then
                    Dim girderLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                    ' Only straight polyline girder axes are handled, so a girder drawn as an arc
                    ' adds nothing.
                    If girderLineGraphy Is Nothing = False AndAlso TypeOf girderLineGraphy Is PolyLineBlock Then
                        Dim girderBegPt As PointDouble = Nothing
                        Dim girderEndPt As PointDouble = Nothing
                        Obj.GetBegEndPoint(girderBegPt, girderEndPt)
                        Dim girderBegPt1 As PointDouble = Nothing
                        Dim girderendpt1 As PointDouble = Nothing
                        girderLineGraphy.GetBegEndPoint(girderBegPt1, girderendpt1)
                        ' Only girders running parallel to the face line Obj are measured;
                        ' lenPtToLine is then the offset from the face to the girder axis.
                        If IsParallel(girderBegPt, girderEndPt, girderBegPt1, girderendpt1) Then
                            Dim lenPtToLine As Double = GetPtToLine(girderBegPt1, girderendpt1, girderBegPt)
                            '######往外是正
                            '半宽要计算墙面的
                            Dim lenWallToGirder As Double = GetPtToLine(begWallPt, endWallPt, girderBegPt1)
                            Dim finalGirderUP As Integer = 0
                            Dim finalGirderDown As Integer = 0
                            ' halfW takes the upper value returned by GetGriderHeight, and halfW /
                            ' 2 is used as the distance from the girder axis to each girder side.
                            MemoryProperDataClass.GetGriderHeight(m_doc, ele, finalGirderDown, finalGirderUP, m_app)
                            Dim halfW As Integer = finalGirderUP
                            ' The face must fall inside the girder's half width. For example,
                            ' halfW = 400 and lenPtToLine = 150 gives 200 - 150 = 50 > 0, so the
                            ' girder is counted.
                            If halfW / 2 - lenPtToLine > 0 Then
                                ' The face line is shifted onto the girder axis and clipped to it,
                                ' which leaves the run where girder and face coincide. If they do
                                ' not overlap, Nothing is returned and the girder is not recorded.
                                Dim movedGirderLineGraphy As GraphicsBlock = GetCrossPartObj(GetMoveObj(Obj, CInt(lenPtToLine), girderBegPt1), girderLineGraphy)
                                If movedGirderLineGraphy Is Nothing = False Then
                                    ' Length already covered by crossing columns is subtracted
                                    ' before the strip area is formed.
                                    Dim cutLen As Double = GirderKJPoleAndBiggerLen(ele, movedGirderLineGraphy)

                                    ' When the girder axis lies farther from the wall centre than
                                    ' half the wall thickness, the strip width is halfW / 2 +
                                    ' offset, otherwise halfW / 2 - offset. For a 3000 mm run with
                                    ' no cut, halfW 400 and offset 150, that gives 3000*350 =
                                    ' 1,050,000 mm² on the first branch and 3000*50 on the second.
                                    ' The formula terms are divided by 1000, so they read in
                                    ' metres.
                                    If lenWallToGirder > curWallLenX / 2 Then
                                        finalArea = finalArea + (movedGirderLineGraphy.CalcLen - cutLen) * (halfW / 2 + lenPtToLine)
                                        formula = formula & CTDbl((movedGirderLineGraphy.CalcLen - cutLen) / 1000) & "*" & CTDbl((halfW / 2 + lenPtToLine) / 1000) & "+"
                                    Else
                                        finalArea = finalArea + (movedGirderLineGraphy.CalcLen - cutLen) * (halfW / 2 - lenPtToLine)
                                        formula = formula & CTDbl((movedGirderLineGraphy.CalcLen - cutLen) / 1000) & "*" & CTDbl((halfW / 2 - lenPtToLine) / 1000) & "+"
                                    End If
                                    ' Recording the id here, after an area was actually added,
                                    ' means a girder rejected by the tests above stays free to be
                                    ' counted by a later call.
                                    colAddBottomGirder.Add(ele.Id.IntegerValue, ele.Id.IntegerValue)
                                End If

                            End If
                        End If

                    End If
                End If
            End If
        Next

        Return finalArea
    End Function
    ''' <summary>
    ''' Returns the total length of girderObj that lies inside the area outline of each column whose
    ''' height range crosses the girder. The sum is kept as an Integer and is 0 when colPole is
    ''' empty or nothing crosses.
    ''' </summary>
    Private Function GirderKJPoleAndBiggerLen(ByVal girderElem As Element, ByVal girderObj As GraphicsBlock) As Double
        Dim AllCrossLen As Integer = 0
        If colPole Is Nothing OrElse colPole.Count = 0 Then
            Return 0
        End If
        Dim girderUP As Integer = 0
        Dim girderBottom As Integer = 0
        ' The girder range is read as (bottom, top) here, while GetPoleAbsoluteUDHeight below
        ' fills (top, bottom), which is why the two calls pass their arguments in a different
        ' order.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderBottom, girderUP)
        Dim judge As New Judgement
        If colPole Is Nothing = False And colPole.Count > 0 Then
            For Each ele As Element In colPole
                ' Elements that Judgement.IsGZZ accepts are left out of the cut.
                If judge.IsGZZ(m_doc, ele) Then
                    Continue For
                End If
                Dim ColumnBottom As Integer = 0
                Dim ColumnTop As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, ColumnTop, ColumnBottom)
                Dim columnGraphy As GraphicsBlock = Nothing
                If IsCross(girderUP, girderBottom, ColumnTop, ColumnBottom) Then
                    columnGraphy = Nothing
                    ' columnGraphy is reset before each query so that a column without an area
                    ' outline is skipped, rather than reusing the previous column's shape.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, columnGraphy)
                    If columnGraphy Is Nothing = False Then
                        Dim cutLength As Integer = GetLineAreaCrossLen(girderObj, columnGraphy)
                        If cutLength <> 0 Then
                            AllCrossLen += cutLength
                        End If
                    End If
                End If

            Next
        End If
        Return AllCrossLen
    End Function
    ''' <summary>
    ''' Measures how much of the wall-face element wqmDeco is overlapped by the elements in the
    ''' three crossing collections, and reports the step, ramp and third-category areas found on the
    ''' first side face where any step or ramp area shows up. It also records the ids of the
    ''' overlapping elements in the QM3DCheckIdClass collections.
    ''' </summary>
    Private Sub GetQQArea(ByVal wqmDeco As Element, ByVal colCrossStep As Collection, ByVal colCrossRampway As Collection, ByVal colCrossYD As Collection, ByRef stepArea As Double, ByRef rampwayArea As Double, ByRef ydArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        If (colCrossStep Is Nothing OrElse colCrossStep.Count = 0) AndAlso (colCrossRampway Is Nothing OrElse colCrossRampway.Count = 0 AndAlso (colCrossYD Is Nothing OrElse colCrossYD.Count = 0)) Then
            ' On this early exit, and whenever no face yields step or ramp area, stepArea,
            ' rampwayArea and ydArea keep the values the caller passed in.
            Exit Sub
        End If

        Dim outSolid As Solid = CalcGeometry3D.ExtraSolid(wqmDeco)
        If outSolid Is Nothing Then
            Return
        End If
        ' Side faces are gathered from both the interior and the exterior shell, and the loop
        ' below walks them in that order. The CType requires wqmDeco to be a HostObject.
        Dim lstOfRefer As List(Of Reference) = HostObjectUtils.GetSideFaces(
            CType(wqmDeco, HostObject), ShellLayerType.Interior)
        lstOfRefer.AddRange(HostObjectUtils.GetSideFaces(CType(wqmDeco, HostObject),
                                    ShellLayerType.Exterior))
        Dim colIntPolyInfo As Collection = New Collection()
        Dim workSolid As Solid = outSolid

        Dim colDecoInfo As Collection = New Collection() '扣板

        Dim colIntSolidInfoStep As New List(Of SolidInfo)
        Dim colIntSolidInfoXYD As New List(Of SolidInfo)
        Dim colIntSolidInfoYD As New List(Of SolidInfo)

        ' Each crossing collection is intersected with the same workSolid and splits into two
        ' lists of solid information. The matching pair is passed to GetAreaGraphyParam below with
        ' priority 1 for steps, 2 for ramps and 3 for the third collection. colDecoInfo is shared
        ' by all three calls.
        GetInterAndDiffSolid(workSolid, colCrossStep, colIntSolidInfoStep, colIntSolidInfoXYD, colDecoInfo, False)


        Dim colIntSolidInfoOther As New List(Of SolidInfo)
        Dim colIntSolidInfoStepOther As New List(Of SolidInfo)
        Dim colIntSolidInfoXYDOther As New List(Of SolidInfo)
        GetInterAndDiffSolid(workSolid, colCrossRampway, colIntSolidInfoOther, colIntSolidInfoStepOther, colDecoInfo, False)

        Dim colIntSolidInfoYZ As New List(Of SolidInfo)
        Dim colIntSolidInfoFSKG As New List(Of SolidInfo)
        Dim colIntSolidInfoJG As New List(Of SolidInfo)
        GetInterAndDiffSolid(workSolid, colCrossYD, colIntSolidInfoYZ, colIntSolidInfoFSKG, colDecoInfo, False)


        Dim selectedFace As Face '平面
        Dim axisX As Autodesk.Revit.DB.Line = Nothing
        Dim axisY As Autodesk.Revit.DB.Line = Nothing
        '操作平面的原点
        Dim orginPlanPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing

        Dim x As Double = 0
        Dim y As Double = 0
        Dim workPlane As String = BaseGraphy.XOY
        Dim objAxisInfo As New AxisInformation
        ' bFirst lets the 3D intersection solids for non-planar faces be built once, on the first
        ' such face, and then reused for every later curved face.
        Dim bFirst As Boolean = True
        For Each item As Reference In lstOfRefer
            Dim curStepArea As Double = 0.0
            Dim curRampwayArea As Double = 0.0
            Dim curYdArea As Double = 0.0
            selectedFace = CType(wqmDeco.GetGeometryObjectFromReference(item), Face)
            If selectedFace Is Nothing = False Then
                If TypeOf selectedFace Is PlanarFace Then

                    Dim bIsHorFace As Boolean = False
                    ' A face counts as horizontal when its normal at the middle of its UV range
                    ' has Z within PRECISION of +1 or -1.
                    If Abs(selectedFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(selectedFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        bIsHorFace = True
                    End If

                    ' A face whose local axis frame cannot be built is skipped. x and y stay 0, so
                    ' every face uses the same zero reference offsets.
                    If CalcGeometry3D.GetRelativeCoordinate(selectedFace, axisX, axisY, orginPlanPt, vectorX, vectorY, workPlane) = False Then
                        Continue For
                    End If
                    objAxisInfo.axisX = axisX
                    objAxisInfo.axisY = axisY
                    objAxisInfo.originPt = orginPlanPt
                    objAxisInfo.vectorX = vectorX
                    objAxisInfo.vectorY = vectorY
                    objAxisInfo.yRef = y
                    objAxisInfo.xRef = x
                    objAxisInfo.xyzRef = workPlane
                    Dim objGraphy As GraphicsWithHole() = Nothing
                    ' Horizontal faces are turned into plan area graphics directly, while other
                    ' faces are unfolded into their own local frame through objAxisInfo.
                    If bIsHorFace Then
                        CalcTransform.TransformFaceToAreaGraphy(selectedFace, objGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(selectedFace, objAxisInfo, objGraphy)
                    End If

                    If objGraphy Is Nothing Then
                        Continue For
                    End If
                    For Each gwithHole As GraphicsWithHole In objGraphy
                        ' colOverInfo starts empty for each region and collects the overlap pieces
                        ' from all three GetAreaGraphyParam calls, so the pieces carry their
                        ' category as a priority.
                        Dim colOverInfo As List(Of BasicOverObjClass1) = Nothing

                        ''''''''''台阶'''''''''''
                        GetAreaGraphyParam(gwithHole, selectedFace, bIsHorFace, colIntSolidInfoXYD, colIntSolidInfoStep,
                                           objAxisInfo, 1, colOverInfo)

                        ''''''''''坡道'''''''''''
                        GetAreaGraphyParam(gwithHole, selectedFace, bIsHorFace, colIntSolidInfoStepOther, colIntSolidInfoOther,
                                           objAxisInfo, 2, colOverInfo)
                        ''''''''''降板'''''''''''
                        GetAreaGraphyParam(gwithHole, selectedFace, bIsHorFace, colIntSolidInfoFSKG, colIntSolidInfoYZ,
                                           objAxisInfo, 3, colOverInfo)


                        If (colOverInfo Is Nothing = False AndAlso colOverInfo.Count <> 0) Then
                            ' The face region goes in with priority 0 and the overlap pieces with
                            ' priorities 1 to 3. GetModuleOverObj returns the resulting pieces
                            ' with the priority that owns each one, and their areas are summed per
                            ' category.
                            Dim priorityItem As New BasicOverObjClass1
                            priorityItem.priority = 0
                            priorityItem.obj = gwithHole
                            Dim colOverInfo2 As List(Of BasicOverObjClass) = Nothing
                            GetModuleOverObj(priorityItem, colOverInfo, colOverInfo2)
                            If colOverInfo2 Is Nothing = False AndAlso colOverInfo2.Count <> 0 Then
                                For Each item2 As BasicOverObjClass In colOverInfo2
                                    If item2.priority = 1 Then
                                        curStepArea += item2.obj.CalcArea
                                        ' Ids are keyed by their string form and checked first, so
                                        ' each element is recorded once per check collection.
                                        If QM3DCheckIdClass.colStep.Contains(item2.id.ToString) = False Then
                                            QM3DCheckIdClass.colStep.Add(item2.id, item2.id.ToString)
                                        End If

                                    ElseIf item2.priority = 2 Then
                                        curRampwayArea += item2.obj.CalcArea
                                        If QM3DCheckIdClass.colRampway.Contains(item2.id.ToString) = False Then
                                            QM3DCheckIdClass.colRampway.Add(item2.id, item2.id.ToString)
                                        End If

                                    Else
                                        curYdArea += item2.obj.CalcArea
                                        If QM3DCheckIdClass.colRampway.Contains(item2.id.ToString) = False Then
                                            QM3DCheckIdClass.colRampway.Add(item2.id, item2.id.ToString)
                                        End If

                                    End If
                                Next
                            End If
                        End If
                    Next
                Else
                    If bFirst Then
                        ''''''''''台阶'''''''''''
                        colIntSolidInfoYD = GetInterSolid(colCrossStep, workSolid, colDecoInfo, False)
                        colIntSolidInfoXYDOther = GetInterSolid(colCrossRampway, workSolid, colDecoInfo, False)
                        colIntSolidInfoJG = GetInterSolid(colCrossYD, workSolid, colDecoInfo, False)
                        bFirst = False
                    End If


                    ' For curved faces the covered area comes from the 3D intersection solids
                    ' instead of flat region overlap. The result is multiplied by 1,000,000 before
                    ' it is summed.
                    curStepArea = GetNeedSubArea(selectedFace, colIntSolidInfoYD, False) * 1000 * 1000

                    curRampwayArea = GetNeedSubArea(selectedFace, colIntSolidInfoXYDOther, False) * 1000 * 1000

                    curYdArea = GetNeedSubArea(selectedFace, colIntSolidInfoJG, False) * 1000 * 1000
                End If
                ' Only step or ramp area ends the search. A face that is covered only by the third
                ' category leaves the outputs untouched and the loop moves on to the next face.
                If curRampwayArea <> 0 OrElse curStepArea <> 0.0 Then
                    stepArea = curStepArea
                    rampwayArea = curRampwayArea
                    ydArea = curYdArea
                    Exit Sub
                End If

            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds IntOutParam as a flat Collection with one group of ten values for each wall (listed
    ''' as values of wlist) that the wainscot line qqGraphy reaches. Running totals for openings and
    ''' cut areas are carried from wall to wall.
    ''' </summary>
    Private Sub GetQQParam(ByVal qqGraphy As GraphicsBlock, ByVal wlist As Dictionary(Of GraphicsBlock, Collection), ByVal isAddPoleSide As Boolean, ByVal isDedMCD As Boolean, ByVal isAddHoleSide As Boolean, ByRef IntOutParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByVal isQDorDE As Double, ByVal areaHoleCondition As Double, ByVal qqHeight As Double)
        ' IntOutParam is always replaced, so the caller gets an empty collection when wlist is
        ' empty.
        IntOutParam = New Collection
        If wlist Is Nothing OrElse wlist.Count = 0 Then
            Exit Sub
        End If
        Dim zrs As Double = 0.0
        Dim kjcscj As Double = 0.0
        Dim allTJXArea As Double = 0.0
        Dim sFormulaMCD As String = ""
        Dim remarkTjx As String = ""
        Dim len As Double = qqGraphy.CalcLen
        '墙裙的上沿
        Dim qqTop As Integer = lineDecoDownHeight + qqHeight
        '墙裙的下沿
        Dim qqBottom As Integer = lineDecoDownHeight

        Dim listKeys As Dictionary(Of GraphicsBlock, Collection).KeyCollection = wlist.Keys
        Dim listValues As Dictionary(Of GraphicsBlock, Collection).ValueCollection = wlist.Values
        ' Keys and values are read by the same index i, which pairs each decoration line with its
        ' list of walls.
        Dim countWall As Integer = listKeys.Count

        '遍历所有线包括台阶上下水平线和坡道上下水平线
        For i As Integer = 0 To countWall - 1
            If listValues(i).Count() <> 0 Then
                '#########各个墙侧内容

                Dim count As Integer = listValues(i).Count()


                ' The wall lists are VB Collections and therefore 1-based, and each item must be a
                ' Wall.
                For j As Integer = 1 To count
                    Dim colWindow As New Collection
                    Dim eachItemWallInfo As Wall = listValues(i)(j)
                    Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, eachItemWallInfo)
                    Dim interGraphy As GraphicsBlock = Nothing
                    Dim minParallelObj As GraphicsBlock = Nothing
                    '获取所有的平行线
                    Dim colParallelWallSideMidLine As GraphicsBlock() = GetWallSideParallelMidLine(eachItemWallInfo, True)
                    '获取最近的平行线
                    Dim dist As Double = 2147483647
                    If colParallelWallSideMidLine Is Nothing = False Then
                        For Each thisobj As GraphicsBlock In colParallelWallSideMidLine
                            Dim thisdist As Double = Abs(GetTwoObjDist(qqGraphy, thisobj))
                            If thisdist < dist Then
                                minParallelObj = thisobj
                                dist = thisdist
                            End If
                        Next
                    End If

                    Dim movedObjInteract As GraphicsBlock = Nothing
                    '先移动后相交，第一个相交
                    Dim wallLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app,
                        eachItemWallInfo)
                    ' When the wainscot runs parallel to the wall, its line is shifted by dist
                    ' onto the nearest side line and clipped to it. A wall with no side line or no
                    ' overlap is skipped without adding output.
                    If IsParallelObj(qqGraphy, wallLineGraphy) Then
                        interGraphy = minParallelObj
                        If interGraphy Is Nothing Then
                            Continue For
                        End If
                        '多段线要加上墙侧

                        If (TypeOf qqGraphy Is PolyLineBlock) Then
                            '处理多段线的时候，用构建的柱一样的延长规则
                            interGraphy = GetWallExtensionSideLine(eachItemWallInfo, interGraphy, colWallLB)
                        End If
                        Dim begPt As PointDouble = Nothing
                        Dim endPt As PointDouble = Nothing
                        interGraphy.GetBegEndPoint(begPt, endPt)
                        Dim movedCurve As GraphicsBlock = GetMoveObj(qqGraphy, dist, begPt)
                        movedObjInteract = GetCrossPartObj(interGraphy, movedCurve)
                        If movedObjInteract Is Nothing Then
                            Continue For
                        End If
                    End If

                    ' Walls that are not parallel to the wainscot go straight to this step.
                    ' Parallel walls reach it only after the clip above has succeeded.
                    If movedObjInteract Is Nothing = False OrElse IsParallelObj(qqGraphy, wallLineGraphy) = False Then
                        '########柱位移到墙侧上
                        Dim AjustObjCurve As GraphicsBlock = GetDecorateMoveToWallLocationLine(eachItemWallInfo, listKeys(i))
                        '   ########相交,所以可以是线和面求相交
                        Dim AreaObjInteract As GraphicsBlock = Nothing
                        AreaObjInteract = GetCrossPartObj(wallLineGraphy, AjustObjCurve)

                        ' An isQDorDE of exactly 0 selects the QD linear opening threshold, and
                        ' any other value selects the general one.
                        If isQDorDE = 0 Then
                            GetQQWindowParam(colMCD, eachItemWallInfo, AreaObjInteract, linearDecoHoleConditionQD, areaHoleCondition, colWindow, QM3DCheckIdClass)
                        Else
                            GetQQWindowParam(colMCD, eachItemWallInfo, AreaObjInteract, linearDecoHoleCondition, areaHoleCondition, colWindow, QM3DCheckIdClass)
                        End If
                        Dim tjxRemark As String = ""
                        Dim tjxQQArea As Double = 0.0
                        Dim tjxCutRemark As String = ""
                        Dim tjxArea As Double = 0.0
                        ' The returned area and tjxArea are added to totals that keep growing
                        ' across walls, so each later group in IntOutParam holds the sum for all
                        ' walls processed so far.
                        tjxQQArea = CalcTJXQQMLCArea(colMCD, curEle, eachItemWallInfo, tjxRemark, tjxArea, tjxCutRemark, QM3DCheckIdClass)
                        zrs += tjxQQArea
                        allTJXArea += tjxArea
                        ' Remarks are wrapped in parentheses and joined without separators, for
                        ' example "(a)(b)".
                        If tjxRemark <> "" Then
                            If sFormulaMCD = "" Then
                                sFormulaMCD = "(" & tjxRemark & ")"
                            Else
                                sFormulaMCD = sFormulaMCD & "(" & tjxRemark & ")"
                            End If
                        End If
                        If tjxCutRemark <> "" Then
                            If remarkTjx = "" Then
                                remarkTjx = "(局部吊顶RTF和" & tjxCutRemark & ")"
                            Else
                                remarkTjx = remarkTjx & "(局部吊顶RTF和" & tjxCutRemark & ")"
                            End If
                        End If
                        '下料宽度要加上桩间墙高度
                        Dim curClHeigh As Double = tjxHeight
                        '###下料宽度要加上墙线的高度+柱间墙的高度##
                        Dim curXlwd As Double = (listKeys(i).CalcLen() + kjcscj) * curClHeigh

                        If isDedMCD Then
                            ' colWindow holds five entries per opening: bottom elevation at kw,
                            ' width at kw+1, height at kw+2 and a type text at kw+3. With ten
                            ' entries, kw takes the values 1 and 6.
                            For kw As Integer = 1 To colWindow.Count() - 1 Step 5
                                Dim heightCutLen As Integer = 0
                                ' An opening whose height range crosses the band from
                                ' lineDecoDownHeight to lineDecoDownHeight + tjxHeight reduces the
                                ' width, and heightCutLen is filled by IsCross.
                                If IsCross(lineDecoDownHeight + curClHeigh, lineDecoDownHeight, CInt(colWindow.Item(kw)) + CInt(colWindow.Item(kw + 2)), CInt(colWindow.Item(kw)), heightCutLen) Then
                                    If colWindow.Item(kw + 3) = MsgClass.MsgStrC(6840) OrElse colWindow.Item(kw + 3) = MsgClass.MsgStrC(6884) OrElse colWindow.Item(kw + 3) = MsgClass.MsgStrC(6876) Then
                                        ' For the three listed opening types, the area from
                                        ' CalcTJXQQMLCArea is subtracted instead, and a fresh
                                        ' QM3DCheckIdClass is passed so that this lookup does not
                                        ' record ids in the caller's collections.
                                        curXlwd = curXlwd - CalcTJXQQMLCArea(colMCD, eachItemWallInfo, eachItemWallInfo, "", New QM3DCheckIdClass, tjxHeight)
                                    Else
                                        ' Other openings subtract the crossed height times the
                                        ' opening width, for example 50 * 900 = 45,000.
                                        curXlwd = curXlwd - heightCutLen * CInt(colWindow.Item(kw + 1))
                                    End If
                                End If

                            Next
                        End If



                        '       ########后四个
                        IntOutParam.Add(len)
                        IntOutParam.Add(kjcscj)
                        IntOutParam.Add(qqHeight)



                        IntOutParam.Add(colWindow)
                        IntOutParam.Add(curXlwd)
                        '      '#########前四个############
                        IntOutParam.Add(wallPly)

                        IntOutParam.Add(sFormulaMCD)
                        '#########面积加进去
                        IntOutParam.Add(zrs)
                        IntOutParam.Add(remarkTjx)
                        IntOutParam.Add(allTJXArea)

                    End If

                Next
            End If

        Next
    End Sub
End Class
