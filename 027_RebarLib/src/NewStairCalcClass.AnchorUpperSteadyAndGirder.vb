' Works out the anchorage ends of stair-run main bars against the next landing or the run's upper
' girder, and places distribution bars across a run. Set_ATaOrAtb_Node_AnchorUpperSteady evaluates
' an anchorage-length expression chosen by style. It then uses WhetherAnchorGirder and
' CalcGirderWidth to decide whether the bar end lands in the girder, and returns a NodeCalcClass
' holding one or two end points plus its length text. SetRebarJsJ joins such begin and end nodes
' onto a bar's middle polyline and builds comma-separated length and direction strings.
' Set_Stair_Fbj spaces bars between two offsets and hands each one to CalcNewRebar. Lengths are
' kept in millimetres and divided by 304.8 to become Revit's internal feet.
Imports Autodesk.Revit.DB
Imports CadLib.CalculateLib
Imports CxGeometryLib.Cx2DSolidBaseClass
Imports Func.ThreeDCalcClass
Imports GraphicsMathLib
Imports RebarCalcLib
Imports RebarEngine
Imports RebarFunc.GraphicOperation
Imports RebarLib.CalcPubClass
Imports RevitCXConversionLib
Imports RevitGeometryLib.RevitGeoClass
Imports System.Math

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    '' 交线钢筋信息

    '用附近梁底端定位
    Private Function Set_ATaOrAtb_Node_AnchorUpperSteady(ByRef anchorBegXyz As XYZ, otherXyz As XYZ, reinInfo As ReinInfoAnalyClass,
                                                         para As StairCalcParaClass, stairRun As StairRunClass,
                                                         style As String, isAddHook As Boolean, isUpper As Boolean) As NodeCalcClass

        Dim expressFun As String = ""

        ' Each of the three recognised styles picks one setting by name, the upper or lower
        ' variant chosen by isUpper.
        Select Case style
            Case mCalcName & XmlNodeNameInfo.梯梁上部
                If isUpper Then
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.上部避让值1))
                Else
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.下部避让值1))
                End If
            Case mCalcName & XmlNodeNameInfo.梯梁上部下排
                If isUpper Then
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.上部下排避让值1))
                Else
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.下部下排避让值1))
                End If
            Case mCalcName & XmlNodeNameInfo.主筋中柱
                '中柱 端位置判断
                If isUpper Then
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.上部避让值11))
                Else
                    expressFun = FormatString(GetCalcSetValueByName(mCalcName & XmlNodeNameInfo.下部避让值11))
                End If
        End Select

        ' The expression is evaluated for this bar's diameter zj and grade lb. The value is
        ' rounded to whole millimetres, and a non-positive result means no anchorage node at all.
        Dim jsMap As New JssMapData(EnumJssResultType.AnchorLength, reinInfo.zj, False)
        Dim jssResult As JssResult = GetCalcMGValue(expressFun, reinInfo.zj, reinInfo.lb, jsMap)
        Dim resultFunStr As String = jssResult.Express
        Dim gbcLen As Double = Math.Round(jssResult.Value)
        If gbcLen <= 0 Then
            Return Nothing
        End If

        ' The cover tdbhc is measured square to the slab, so dividing by SinValue turns it into a
        ' distance along the slope; for example, 20 mm with SinValue 0.5 moves the start 40 mm
        ' along lineVert.
        Dim runBegXyz As XYZ = GetExpendPt(anchorBegXyz, para.lineVert, tdbhc / para.SinValue / 304.8)




        '判断是否有交线钢筋 , 获取交线钢筋基础信息
        Dim anchorGirderInfo As GirderInfoClass = Nothing
        Dim ullXyz As XYZ = Nothing

        ' The girder is only looked up when IsCanGetGirderInfo accepts it; its geometry comes from
        ' IntersectEleDic, keyed by the element's integer id.
        If IsCanGetGirderInfo(stairRun.UpGrider) Then
            Dim girderInfo As GirderInfoClass = IntersectEleDic.Item(stairRun.UpGrider.Id.IntegerValue)

            If WhetherAnchorGirder(runBegXyz, otherXyz, girderInfo.solid) Then
                '重新判断

                Dim tempStartXyz As XYZ = runBegXyz
                Dim grBhc = 0.0
                ' On success tempStartXyz becomes the girder's first crossing along lineVert, and
                ' grBhc becomes the rounded distance between the first and last crossings. So
                ' ullXyz lies on the girder's far face.
                If CalcGirderWidth(tempStartXyz, para.lineVert, girderInfo, grBhc) Then
                    ''计算是否锚入此梁内
                    '计算过墙长
                    ullXyz = GetExpendPt(tempStartXyz, para.lineVert, grBhc / 304.8)  '此时的点定位在外边
                    anchorGirderInfo = girderInfo           '这里暂时不处理此梁的信息 只是作为判断时候进行锚入返回

                    ' When the girder's near face is closer to the other bar end than the covered
                    ' start point, the start is pulled back to that face.
                    Dim length1 = CalcDistance(tempStartXyz, otherXyz)
                    Dim length2 = CalcDistance(runBegXyz, otherXyz)
                    If length1 < length2 Then
                        '说明锚入此梁内  需要判断下  点交换
                        runBegXyz = tempStartXyz
                    End If

                End If
            End If
        End If

        Dim nodeResultXyz As XYZ()
        Dim nodeResultStr As String

        ' With neither a landing nor an anchoring girder nothing is returned, and the caller's
        ' anchorBegXyz keeps its value.
        If stairRun.nextLandClass Is Nothing AndAlso anchorGirderInfo Is Nothing Then
            Return Nothing
        End If


        ' Writes the adjusted start back through ByRef so the caller's bar begins where this node
        ' begins.
        anchorBegXyz = runBegXyz

        ' Horizontal copy of lineVert, used as the direction of the bent leg inside the landing.
        Dim lineLeft As XYZ = New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        nodeResultXyz = Nothing
        nodeResultStr = ""

        Dim jsJ As String = ""
        jsJ = "直段"

        '当休息平台不为空时
        If stairRun.nextLandClass IsNot Nothing Then

            ' Height of the bar centre inside the landing: the landing top maxZ less tbHou, ptbbhc
            ' and half the diameter, converted to feet.
            Dim nodeLnbcz As Double = stairRun.nextLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj / 2) / 304.8

            '锚固 第一段 长
            Dim nodeLen1 = Math.Round((nodeLnbcz - runBegXyz.Z) / para.CosValue * 304.8)

            ' The whole anchorage fits on the slope, so the node is a single straight end point.
            If nodeLen1 >= gbcLen Then

                '只有一段
                Dim nodeTempEndXyz As XYZ = GetExpendPt(runBegXyz, para.lineVert, gbcLen / 304.8)
                nodeResultXyz = {nodeTempEndXyz}
                nodeResultStr = resultFunStr

            Else
                '直接锚入平台内
                Dim nodeTempXyz As XYZ = GetExpendPt(runBegXyz, para.lineVert, nodeLen1 / 304.8)

                ' The part that does not fit is bent horizontally. It is kept only if it exceeds
                ' 25 mm and reaches 4.5·zj with a hook or 3·zj without one; for zj 12 with a hook
                ' the leg must be at least 54.
                Dim lastLen = Math.Round(gbcLen - nodeLen1)

                If lastLen > 25 AndAlso ((isAddHook AndAlso lastLen >= 4.5 * reinInfo.zj) OrElse (isAddHook = False AndAlso lastLen >= 3 * reinInfo.zj)) Then
                    '有一半弯折
                    Dim nodeTempEndXyz As XYZ = GetExpendPt(nodeTempXyz, lineLeft, lastLen / 304.8)

                    nodeResultXyz = {nodeTempXyz, nodeTempEndXyz}
                    nodeResultStr = resultFunStr
                Else
                    '说明有余量
                    '那么有标注字符之类的 就需要再处理下
                    nodeResultXyz = {nodeTempXyz}
                    ' Without the bent leg the text becomes the straight length nodeLen1 instead
                    ' of the expression.
                    nodeResultStr = nodeLen1
                End If
            End If

        ElseIf anchorGirderInfo IsNot Nothing Then
            '只有梁的时候
            Dim temphjz = Math.Round(CalcDistance(ullXyz, runBegXyz))
            ' Straight room in the girder is the distance to its far face less the girder cover;
            ' for example, 300 − 25 gives 275, so an anchorage of 250 goes straight in.
            Dim bhc = GetGirderBhc(anchorGirderInfo.colProfile, tdbhc)
            If gbcLen <= temphjz - bhc Then '可以直锚入
                '只有一段
                Dim nodeTempEndXyz As XYZ = GetExpendPt(runBegXyz, para.lineVert, gbcLen / 304.8)
                nodeResultXyz = {nodeTempEndXyz}
                nodeResultStr = resultFunStr
            Else
                '需要上弯入  找点
                Dim tempRunBegXyz As XYZ = GetExpendPt(runBegXyz, para.lineVert, (temphjz - bhc) / 304.8)

                Dim lnk = gbcLen - (temphjz - bhc)
                Dim tempLongHookXyz As XYZ = GetExpendPt(tempRunBegXyz, -XYZ.BasisZ, lnk / 304.8)

                ' If the leg crosses the girder solid, its end is moved to the first crossing
                ' lifted by the cover, and lnk is re-measured from the bend.
                Dim listRes = GetOrderIntersectXyz(Line.CreateBound(tempRunBegXyz, tempLongHookXyz), anchorGirderInfo.solid)
                If Not listRes Is Nothing AndAlso listRes.Count > 0 Then
                    tempLongHookXyz = GetExpendPt(listRes.Item(0), XYZ.BasisZ, bhc / 304.8)
                    lnk = Math.Round(CalcDistance(tempLongHookXyz, tempRunBegXyz))
                End If

                ' The leg follows the same minimums as at the landing: over 25 mm, and at least
                ' 4.5·zj with a hook or 3·zj without. Otherwise it is dropped.
                If lnk <= 25 Then
                    tempLongHookXyz = Nothing
                Else
                    If isAddHook AndAlso lnk >= 4.5 * reinInfo.zj Then

                    ElseIf isAddHook = False AndAlso lnk >= 3 * reinInfo.zj Then
                    Else
                        tempLongHookXyz = Nothing
                    End If
                End If

                ' Without a leg the node is the straight part only, with its numeric length as
                ' text.
                If IsXYZDblNothing(tempLongHookXyz) Then
                    nodeResultXyz = {tempRunBegXyz}
                    nodeResultStr = temphjz - bhc
                Else

                    ' The expression text is kept only when straight part plus leg still equal the
                    ' evaluated anchorage; otherwise their numeric sum replaces it.
                    If (lnk + temphjz - bhc) = gbcLen Then

                    Else
                        resultFunStr = lnk + temphjz - bhc
                    End If

                    nodeResultXyz = {tempRunBegXyz, tempLongHookXyz}
                    nodeResultStr = resultFunStr
                End If

            End If
        End If


        If nodeResultXyz Is Nothing Then Return Nothing

        ' Points run outward from the adjusted start, and the shape label is the fixed jsJ value.
        Return New NodeCalcClass(nodeResultXyz, nodeResultStr, jsJ)
    End Function

    '是否锚入此梁内   true 锚入 false 非锚入
    Private Function WhetherAnchorGirder(anchorXyz As XYZ, otherXyz As XYZ, solid As Solid) As Boolean
        ' The direction from the other end toward the anchor point is flattened to horizontal for
        ' the inside-solid tests, which use a very large probe range.
        Dim oriVector = anchorXyz - otherXyz
        Dim tempVector = New XYZ(oriVector.X, oriVector.Y, 0)

        '首先判断两个点是否都在solid内 如果都在好办 如果一点在一点不在 需要往另一端延伸下 如果都不在 则肯定不在
        Dim isAnchorIn = WhetherTheXyzIsInSolid(anchorXyz, solid, tempVector, 1000000)
        Dim isOtherIn = WhetherTheXyzIsInSolid(otherXyz, solid, tempVector, 1000000)

        Dim testXyz As XYZ

        '两点都不在solid内
        If isAnchorIn = False AndAlso isOtherIn = False Then

            '从本点偏移10 墙厚的距离  再判断 避免在dwg中绘制时 内部小数的影响
            testXyz = GetExpendPt(anchorXyz, oriVector, 10)
            Dim listRes = GetOrderIntersectXyz(Line.CreateBound(otherXyz, testXyz), solid)
            If Not listRes Is Nothing AndAlso listRes.Count > 0 Then
                '有交点
                '计算距离 
                Dim length = CalcDistance(listRes(0), anchorXyz)

                ' The first crossing counts as anchoring when it lies within cover plus 50 of the
                ' anchor point; with tdbhc 20 that limit is 70.
                Dim tempLength = tdbhc + 50
                If length < tempLength Then
                    Return True
                End If

            End If

        ElseIf isAnchorIn AndAlso (Not isOtherIn) Then

            '锚点在里面 其他点不在里面
            Return True
        End If

        Return False
    End Function

    '判断锚入的包围点是否在梁底port内 是否符合要求   true 包围点在最底端内 false 包围点不是在最底端内
    Private Function JudgeAnchorLowerGirderXyz(ByRef arrXyz As XYZ(), girderInfo As GirderInfoClass) As Boolean
        ' Each segment of the polyline gets a code: −1 stops the search, 1 marks where the bar
        ' enters the girder, and 2 means keep looking. The array is cleared first, so on False the
        ' caller gets Nothing. For example, codes {2,1,…} keep the points from index 1 on, while
        ' {2,−1,1} gives False.
        Dim runXyzArr As XYZ() = arrXyz
        '数组定义下
        arrXyz = Nothing

        Dim arr As Integer() = Nothing

        For i As Integer = 0 To runXyzArr.Length - 2
            Dim tempStartXyz As XYZ = runXyzArr(i)
            Dim tempEndXyz As XYZ = runXyzArr(i + 1)
            Dim tempOriVector As XYZ = tempEndXyz - tempStartXyz
            Dim tempVector = New XYZ(tempOriVector.X, tempOriVector.Y, 0)
            Dim isStartIn As Boolean = WhetherTheXyzIsInSolid(tempStartXyz, girderInfo.solid, tempVector, girderInfo.width)
            Dim isEndIn As Boolean = WhetherTheXyzIsInSolid(tempEndXyz, girderInfo.solid, tempVector, girderInfo.width)

            ' ReDim arr(0) on the first pass and Preserve arr(i) afterwards keep the array exactly
            ' i+1 long.
            If arr Is Nothing Then
                ReDim arr(0)
            Else
                ReDim Preserve arr(i)
            End If

            Dim isJudge As Integer = -1

            ' If neither end is inside and the segment itself crosses the solid, the code is −1.
            ' If it does not cross, a line reaching back past the start by the girder width is
            ' tried; a crossing within cover plus 50 of the start gives 1, and anything else gives
            ' 2.
            If isStartIn = False AndAlso isEndIn = False Then
                Dim lineSegList As List(Of XYZ) = GetOrderIntersectXyz(Line.CreateBound(tempStartXyz, tempEndXyz), girderInfo.solid)
                If lineSegList Is Nothing OrElse lineSegList.Count = 0 Then
                    Dim tempXyz As XYZ = GetExpendPt(tempStartXyz, -tempOriVector, girderInfo.width)
                    lineSegList = GetOrderIntersectXyz(Line.CreateBound(tempEndXyz, tempXyz), girderInfo.solid)
                    If lineSegList Is Nothing OrElse lineSegList.Count = 0 Then
                        '不在墙面内
                        isJudge = 2
                    Else
                        '计算距离
                        Dim length = CalcDistance(lineSegList(0), tempStartXyz)
                        Dim tempLength = tdbhc + 50
                        If length <= tempLength Then
                            isJudge = 1
                        Else
                            isJudge = 2
                        End If

                    End If
                Else
                    isJudge = -1
                End If

            ElseIf isStartIn AndAlso isEndIn = False Then
                isJudge = 1

            ElseIf isStartIn AndAlso isEndIn Then
                isJudge = 2
            Else
                isJudge = -1

            End If

            arr(i) = isJudge

        Next

        Dim index As Integer = -1

        ' Scans in order and stops at the first −1, or takes the first 1 that appears before any
        ' −1.
        For i As Integer = 0 To arr.Length - 1

            Dim aia = arr(i)
            If aia = -1 Then
                Exit For
            End If

            If aia = 1 Then

                index = i

                Exit For
            End If

            If aia = 2 Then

            End If

        Next

        If index = -1 Then
            Return False
        End If

        ' Copies the points from the chosen segment's start to the end, growing the result by one
        ' each step.
        For i As Integer = index To runXyzArr.Length - 1
            If arrXyz Is Nothing Then
                ReDim arrXyz(0)
            Else
                ReDim Preserve arrXyz(arrXyz.Length)
            End If

            arrXyz(arrXyz.Length - 1) = runXyzArr(i)
        Next

        Return True
    End Function

    '计算梁宽
    Private Function CalcGirderWidth(ByRef runBegXyz As XYZ, lineVert As XYZ, girderInfo As GirderInfoClass, ByRef width As Double) As Boolean
        ' Probes a line reaching girderInfo.width to both sides of the point along lineVert. With
        ' fewer than two crossings it returns False and leaves both ByRef values untouched.
        Dim tempStartXyz As XYZ = GetExpendPt(runBegXyz, -lineVert, girderInfo.width)
        Dim tempEndXyz As XYZ = GetExpendPt(runBegXyz, lineVert, girderInfo.width)
        Dim listPoints As List(Of XYZ) = GetOrderIntersectXyz(Line.CreateBound(tempStartXyz, tempEndXyz), girderInfo.solid)

        If listPoints Is Nothing OrElse listPoints.Count < 2 Then Return False

        ' The width is the rounded span between the first and last crossings, and the point moves
        ' to the first crossing on the backward side.
        width = Math.Round(CalcDistance(listPoints(0), listPoints(listPoints.Count - 1)))
        runBegXyz = listPoints(0)
        Return True
    End Function


    '处理交线将合并的方法填入此变量中
    Private Sub SetRebarJsJ(ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String, begNode As NodeCalcClass, endNode As NodeCalcClass)
        ' Merges the middle polyline first, so the per-segment texts describe merged segments.
        listXyz = CombineThreedCurve(listXyz)
        '创建计算书  lineJsjStr, lineGszjStr
        If String.IsNullOrWhiteSpace(jsj) Then
            '获取两端的角度
            Dim lineNor As New XYZ(0, 0, 1)
            For i As Integer = 0 To listXyz.Count - 2
                Dim _stXyz As XYZ = listXyz(i)
                Dim _endXyz As XYZ = listXyz(i + 1)

                Dim _jsjStr As String = Math.Round(CalcDistance(_stXyz, _endXyz))

                Dim lineDir As XYZ = _endXyz - _stXyz

                ' The angle to vertical decides the label: within 3 of 0 or 180 gives 向下, within 3
                ' of 90 gives 平直段, and anything else, such as 45, gives 向上.
                Dim lineAngle As Double = Get3DTwoLineAngle(lineDir, lineNor)

                Dim _gszjStr As String = ""

                If Abs(lineAngle) < 3 OrElse Abs(lineAngle - 180) < 3 Then
                    _gszjStr = XmlNodeNameInfo.向下
                ElseIf Abs(lineAngle - 90) < 3 Then
                    _gszjStr = XmlNodeNameInfo.平直段
                Else
                    _gszjStr = XmlNodeNameInfo.向上
                End If

                ' The first segment starts the strings and later ones are appended with commas, so
                ' jsj and gszj keep one entry per segment in the same order.
                If jsj.Length = 0 Then
                    jsj = _jsjStr
                    gszj = _gszjStr
                Else
                    jsj &= "," & _jsjStr
                    gszj &= "," & _gszjStr
                End If


            Next
        End If

        ' The begin node's text is prepended. Its points are inserted at index 0 from last to
        ' first, so they keep their own order ahead of the list.
        If Not begNode Is Nothing Then
            jsj = begNode.jsj & "," & jsj
            gszj = begNode.gszj & "," & gszj
            For i As Integer = begNode.arrXyz.Length - 1 To 0 Step -1
                Dim _xyz = begNode.arrXyz(i)
                listXyz.Insert(0, _xyz)
            Next
        End If
        ' The end node's text and points are appended in order after the middle part.
        If Not endNode Is Nothing Then
            jsj &= "," & endNode.jsj
            gszj &= "," & endNode.gszj
            For j As Integer = 0 To endNode.arrXyz.Length - 1
                Dim _xyz = endNode.arrXyz(j)
                listXyz.Add(_xyz)
            Next
        End If

        '作最后处理 合并直线
        listXyz = CombineThreedCurve(listXyz)
    End Sub


    '计算ln
    Private Function CalcLnLength(calcPara As StairCalcParaClass, stairRun As StairRunClass, landClass As StairLandClass, isBottom As Boolean) As Double
        '00 - 获取点位  -- 中位线 往外偏移 避免外边界
        Dim lineSX As XYZ = New XYZ(-calcPara.lineVert.X, -calcPara.lineVert.Y, 0)

        ' The landing span is measured along two lines across the run width, starting tdbhc in
        ' from one side and tdWidth apart. They start at the run's start for the bottom landing
        ' and at its end otherwise.
        Dim lineStartCenter As XYZ
        Dim lineEndCenter As XYZ
        '获取中心点偏移的中心下休息平台的位置
        If isBottom Then
            lineStartCenter = GetExpendPt(calcPara.startXyz, -calcPara.moveVert, tdbhc / 304.8)
            lineEndCenter = GetExpendPt(lineStartCenter, calcPara.moveVert, stairRun.tdWidth / 304.8)
        Else
            lineStartCenter = GetExpendPt(calcPara.endXyz, -calcPara.moveVert, tdbhc / 304.8)
            lineEndCenter = GetExpendPt(lineStartCenter, calcPara.moveVert, stairRun.tdWidth / 304.8)
        End If

        ' Each line is cast maxMbrLen outward along lineSX, the reversed horizontal run direction,
        ' and GetDestLinePt1 measures it against the landing's oriObj.
        Dim landStartXyz As XYZ = GetExpendPt(lineStartCenter, lineSX, landClass.maxMbrLen)
        Dim landEndXyz As XYZ = GetExpendPt(lineEndCenter, lineSX, landClass.maxMbrLen)
        Dim ln_1 As Double = GetDestLinePt1(landClass.oriObj, TransformGraphy.XYToPointDouble(lineStartCenter), TransformGraphy.XYToPointDouble(landStartXyz), landClass.maxMbrLen)
        Dim ln_2 As Double = GetDestLinePt1(landClass.oriObj, TransformGraphy.XYToPointDouble(lineEndCenter), TransformGraphy.XYToPointDouble(landEndXyz), landClass.maxMbrLen)

        ' The larger of the two lengths is taken. A value above 1.5× the landing width is replaced
        ' by that width; with maxMbrLen 1200, a measured 2000 becomes 1200, while 1700 is kept.
        Dim ln As Double = Math.Max(ln_1, ln_2)

        '如果是大于1.5倍平台宽度 则变成1倍平台宽 
        If ln > landClass.maxMbrLen * 1.5 Then ln = landClass.maxMbrLen

        Return Math.Round(ln)
    End Function

    Private Sub Set_Stair_Fbj(gjxx As String, gjName As String, runOriXyz As XYZ, begXyz As XYZ, endXyz As XYZ,
                             qbjlArr As Double(), stairRun As StairRunClass, para As StairCalcParaClass,
                             stairLand As StairLandClass, arrType As Integer, isTowardsUp As Boolean,
                             Optional wzNormal As XYZ = Nothing)

        If IsXYZDblNothing(begXyz) OrElse IsXYZDblNothing(endXyz) Then Return

        '1 - 分析钢筋信息 - 主要是拿连接信息
        Dim reinInfoArr() As ReinInfoAnalyClass = AnalyzeRebarInfo(gjxx)
        If reinInfoArr Is Nothing Then Return

        '2 - 偏移后 计算个数 
        Dim xcdZzj = qbjlArr(0) + qbjlArr(1)
        Dim sumLength = Math.Round(CalcDistance(begXyz, endXyz))

        '中心点间的剩余 最少切换位置
        Dim leftLength As Double = sumLength - xcdZzj
        If leftLength < 0 Then Return
        Dim count1 As Integer = SetNumericalValueByPrecision(calcAccuracy, leftLength / reinInfoArr(0).JM)
        '计算个数 得有第一个加上
        If count1 <= 0 Then Return

        '再计算增量
        Dim addCount As Double = 0
        ' The actual pitch spreads the remaining length over count1 − 1 gaps, so with 15 bars it
        ' is 2900/14 ≈ 207.1. A single bar keeps pitch 0.
        If count1 > 1 Then
            addCount = leftLength / (count1 - 1)
        End If


        ' The formula text records the same division, such as 2900/200, for the calculation sheet.
        Dim fx As String = SetNumericalCalculationFormula(calcAccuracy, sumLength - xcdZzj & "/" & reinInfoArr(0).JM)

        '3 - 计算 
        '获取3d点位

        Dim movePoint1 As XYZ = GetExpendPt(runOriXyz, para.moveVert, stairRun.tdWidth)
        Dim movePoint2 As XYZ = GetExpendPt(runOriXyz, -para.moveVert, stairRun.tdWidth)

        ' A line across the run through runOriXyz is cut by the run solid. Exactly one resulting
        ' piece is required, and its ends are the run's side faces.
        Dim tempLine As Line = Line.CreateBound(movePoint1, movePoint2)
        Dim intersectList As List(Of Curve) = GetSoildCurveIntersetct(stairRun.solid, tempLine, True)
        If intersectList.Count <> 1 Then
            Return
        End If
        Dim bXyz As XYZ = intersectList(0).GetEndPoint(0)
        Dim eXyz As XYZ = intersectList(0).GetEndPoint(1)
        Dim nowVector As XYZ = eXyz - bXyz

        '投影点  两头各缩进保护层
        bXyz = GetExpendPt(bXyz, nowVector, tdbhc / 304.8)
        eXyz = GetExpendPt(eXyz, -nowVector, tdbhc / 304.8)

        '求出此点定位 最近点的距离 
        Dim pointProj As IntersectionResult = tempLine.Project(begXyz)
        If pointProj Is Nothing Then Return
        Dim projXyz As XYZ = pointProj.XYZPoint

        Dim projVector As XYZ = begXyz - projXyz

        Dim projLength As Double = CalcDistance(begXyz, projXyz)
        bXyz = GetExpendPt(bXyz, projVector, projLength / 304.8)
        eXyz = GetExpendPt(eXyz, projVector, projLength / 304.8)

        Dim runVector As XYZ = endXyz - begXyz


        Dim start1 As Integer = 0
        Dim endNum As Integer = 1

        ' arrType sets the index range. Type 1 places every position, type 2 skips the last, and
        ' type 3 skips both ends; with 15 positions, type 3 places indices 1 to 13.
        If arrType = 2 Then
            endNum = 2
        ElseIf arrType = 3 Then
            start1 = 1
            endNum = 2
        End If

        If (IsXYZDblNothing(wzNormal)) Then
            wzNormal = para.bevalVert
        End If


        Dim hookOriType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left

        For i As Integer = start1 To count1 - endNum
            ' Odd and even positions alternate between the first two parsed bar specifications, so
            ' a second entry is needed whenever an odd index is reached.
            Dim jm1 As Integer = i Mod 2
            Dim reinInfo = reinInfoArr(jm1)
            Dim isAddHook As Boolean = CheckIsAddHook(Me.isHook, reinInfo.lb)

            ' Each bar sits at the first offset plus i pitches from begXyz along the run.
            Dim wzLength As Double = qbjlArr(0) + i * addCount

            Dim starXyz As XYZ = GetExpendPt(bXyz, runVector, wzLength / 304.8)
            Dim endXyz2 As XYZ = GetExpendPt(eXyz, runVector, wzLength / 304.8)
            ' 增加碰休息平台判断 如果碰到 则退出
            Dim wzcddgz As Double = 0

            Dim strtygz As String = ""
            Dim bhzlx As String = ""

            bhzlx = XmlNodeNameInfo.分布筋位置长度包含保护层
            strtygz = stairRun.tdWidth & "-" & tdbhc

            ' If the bar hits the landing, it is cut back by the cover from the intersection: the
            ' end is cut when the start lies outside the landing, otherwise the start moves. The
            ' length text then becomes the measured length, with the label for lengths that
            ' exclude the cover.
            If Not stairLand Is Nothing Then
                Dim landIntersection = GetTheClosestIntersection(Line.CreateBound(starXyz, endXyz2), stairLand.solid)
                If (Not IsXYZDblNothing(landIntersection)) Then
                    nowVector = endXyz2 - starXyz
                    If Not WhetherTheXyzIsInSolid(starXyz, stairLand.solid, New XYZ(0, 0, 1), stairLand.maxMbrLen * 2.0) Then
                        endXyz2 = GetExpendPt(landIntersection, -nowVector, tdbhc / 304.8)
                    Else
                        starXyz = GetExpendPt(landIntersection, nowVector, tdbhc / 304.8)
                    End If
                    bhzlx = XmlNodeNameInfo.分布筋位置长度不包含保护层
                    strtygz = Math.Round(CalcDistance(starXyz, endXyz2))
                End If
            End If

            ' Bars shorter than 4.5 diameters are not created; with zj 10 anything under 45 is
            ' skipped.
            If (CalcDistance(starXyz, endXyz2) < reinInfo.zj * 4.5) Then
                Continue For
            End If
            '定位点
            Dim llist As New List(Of XYZ) From {
                    starXyz, endXyz2
                }

            ' A plane through the bar and a point one unit along wzNormal gives the bar's normal,
            ' which is reversed when the bar does not face up.
            Dim desXyz As XYZ = GetExpendPt(endXyz2, wzNormal, 1)
            Dim bhzPlanePt As Plane = CreatePlaneByXyz(New XYZ() {starXyz, endXyz2, desXyz})
            Dim zbzj As XYZ = bhzPlanePt.Normal
            If Not isTowardsUp Then zbzj = -zbzj

            Dim shapes As String = XmlNodeNameInfo.直段
            SetFbjWzcd(reinInfo.zj, stairRun.StrudDeep, wzNormal, isTowardsUp, llist, strtygz, bhzlx, shapes)

            Dim girdName As String = Me.name & gjName

            ' Each call creates one bar at its own position, while fx and addCount carry the row's
            ' count formula and pitch for the calculation sheet.
            CalcNewRebar(reinInfo.gjxx, girdName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName,
                             reinInfo.djType, llist, strtygz, bhzlx, reinInfo.barType, 1, fx, addCount, zbzj,
                             isAddHook, XmlNodeNameInfo.直段, XmlNodeNameInfo.直段,
                             Autodesk.Revit.DB.Structure.RebarStyle.Standard, hookOriType, hookOriType,
                             isTowardsUp, Nothing, True)
        Next
    End Sub
End Class
