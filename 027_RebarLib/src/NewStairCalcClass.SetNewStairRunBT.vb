' Lays out the longitudinal bars of a plate-type stair run in a Revit model. Each bar is placed at
' a lateral offset across the run, cast against the run solid, shaped at its lower end by the
' landing or girder it meets, and then passed to CalcNewRebar. Arrange_SWSX_BT is the entry point:
' it places the main bars and their distribution bars, then the upper-support bars, and the
' lower-support bars only when a lower landing exists. Each placing routine returns through ByRef
' fbjArr the base points that the following distribution-bar call is laid along. Lengths are in
' millimetres and are divided by 304.8 to become the feet used by Revit points.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CXSolidClass
Imports Func
Imports RebarEngine
Imports RebarFunc
Imports RevitCXConversionLib
Imports RevitLib
Imports RevitGeometryLib

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Cover in millimetres used at the landing: it deepens the lowered landing level in
    ''' Set_New_StairRun_BT_XDPBFWJ and shifts the landing intersection point in
    ''' Set_New_StairRun_BT_TBDJ.
    ''' </summary>
    Dim ptbbhc As Integer

#Region "新楼梯-跑-板式楼梯-标图"
    ''' <summary>
    ''' Places the slanted run bars from startXyz, one per count in reinInfoArr(0).gs, taking their
    ''' length from a configured formula. Each bar either gets a short bend at its lower end, runs
    ''' straight, or is anchored into PreLandClass. fbjArr is filled from the first bar that reaches
    ''' placement, unless the caller passed it in already set.
    ''' </summary>
    Private Sub Set_New_StairRun_BT_XDPBFWJ(gjxx As String, gjName As String, LN As Double, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass,
                                   para As StairCalcParaClass, PreLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        '   踏步标斜-楼梯下垂配筋-非抗震、砌体房屋、框架结构、错层结构、剪力墙结构 板式楼梯计算程序 主要用于绘制梯段，平台，及楼层连接构件的配筋信息
        Dim leftRightRein As RebarEngine.RemainGjClass = Nothing
        Dim oneisoffset As Double = 0
        Dim xyNum As Integer = 0
        Dim moveup As String = GetTDUpQBJL()
        Dim reinInfoArr As ReinInfoAnalyClass() = Nothing
        ' When the rebar text cannot be parsed the method returns without placing anything and
        ' leaves fbjArr unchanged.
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, moveup, reinInfoArr, oneisoffset, leftRightRein, 2) Then Exit Sub
        ' Only the first entry gives the bar count; the entries are later picked alternately by i
        ' Mod 2.
        xyNum = reinInfoArr(0).gs
        ' The largest bar diameter becomes the hangjuName variable for the length formula
        ' evaluated below.
        Dim maxZz As Double = GetMaxReinZJ(reinInfoArr)


        ' Shifts startXyz/endXyz sideways by the edge distance moveup before any bar offsets are
        ' applied.
        SetTheStartOffset(startXyz, endXyz, para.moveVert, moveup)
        Dim calcFormu As String = SetNumericalCalculationFormula(calcAccuracy,
            PZPJGS + "¡ý" & " + " & stairRun.tdWidth & "-" & TEDDJ & "-" & moveup & "-" & XDWZYZHD & "-" & reinInfoArr(0).JM)
        Dim secondCalcFormu As String = PZPJGS + "¡ý" & " + " & stairRun.tbWidth & "-" & reinInfoArr(0).JM & "-HPB300-10-" & stairRun.tbWidth & "-HPB300-8-" & stairRun.tbHeight & "-C20"

        Dim sHooko As RebarHookOrientation = RebarHookOrientation.Left
        Dim eHooko As RebarHookOrientation = RebarHookOrientation.Left
        Dim vlineVert = New XYZ(para.lineVert.X, para.lineVert.Y, 0)

        ' Stays empty when style matches none of the three cases, so the formula evaluates with no
        ' configured expression.
        Dim tdXgstr As String = ""
        '获取梯段的判断条件
        If style = mCalcName & XZPJTD Then
            tdXgstr = FormatString(GetCalcSetValueByName(mCalcName & XZPJYJGTD))
        ElseIf style = mCalcName & XZPJHD Then
            tdXgstr = FormatString(GetCalcSetValueByName(mCalcName & XZPJYJGHD))
        ElseIf style = mCalcName & XDPBFHW Then
            tdXgstr = FormatString(GetCalcSetValueByName(mCalcName & XDPBFHWYJGFHW))
        End If
        ' The rounded horizontal run length feeds both SFNUMBER and tbLen in the formula
        ' variables.
        Dim xx As Double = Math.Round(stairRun.len)
        Dim dblInfo As New JssMapData({SFNUMBER, tbLen, hangjuName},
                                      New Object() {xx, xx, maxZz}, False)
        Dim tmpCalcLen As Double = 0
        Dim tmpCalcFormu As String = ""
        ' Fills tmpCalcLen and tmpCalcFormu from the expression and the variables in dblInfo.
        CalcFormulaValue(tdXgstr, dblInfo, tmpCalcLen, tmpCalcFormu)
        '如果算式中包含了sf函数和R100D函数,说明斜按根数计算的梯段钢筋,则只需将最后一跟的长度修正即可
        If tdXgstr.ToLower.Contains(YJGFHW) OrElse tdXgstr.ToLower.Contains(SF) Then
            ' A formula containing these functions gives a horizontal length, so dividing by
            ' SinValue turns it into a length along the slope. For example, 2400 with SinValue 0.8
            ' gives 3000.
            tmpCalcLen = Math.Round(tmpCalcLen / para.SinValue)
            tmpCalcFormu = tmpCalcFormu & vbLf & secondCalcFormu
        End If
        ' Caps the bar at the sloped run length. When capped, the formula text becomes just the
        ' number, so the printed formula matches the capped length.
        Dim tmpXx = Math.Round(stairRun.len / para.SinValue)
        If tmpCalcLen > tmpXx Then
            tmpCalcLen = tmpXx
            tmpCalcFormu = tmpCalcLen
        End If

        For i As Integer = 0 To xyNum - 1
            '用来存储梯段信息
            sHooko = RebarHookOrientation.Left
            eHooko = RebarHookOrientation.Left
            ' Bars alternate between the first two rebar entries: even indices use entry 0 and odd
            ' indices use entry 1.
            Dim idx As Integer = i Mod 2
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(idx)
            Dim addHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)

            ' Lateral distance in millimetres of bar i across the run, which also takes the
            ' side-rebar settings in leftRightRein into account.
            Dim moveVertLen As Double = RemainGjClass.CalcLayoutMoveLen(i, xyNum, reinInfo.zj, oneisoffset, leftRightRein)
            Dim layoutSp As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveVertLen / 304.8)
            ' Casts 3 feet back down the slope from the offset start point to find where the bar
            ' meets the run solid. Bars whose cast misses the solid are skipped.
            Dim layoutEp As XYZ = ThreeDCalcClass.GetExpendPt(layoutSp, -para.lineVert, 3)
            Dim stairRunLayer As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(Line.CreateBound(layoutSp, layoutEp), stairRun.solid)
            If ThreeDCalcClass.IsXYZDblNothing(stairRunLayer) Then Continue For
            ' Raises the hit point along the slope by (cover + diameter) / SinValue so that the
            ' bar sits inside the concrete by the cover.
            stairRunLayer = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, (tdbhc + reinInfo.zj) / para.SinValue / 304.8)

            '布置吊筋时,往回(-vlineVert)扩一段距离,以此来确定起始点与梁是否相交
            Dim bwlinestart As XYZ = ThreeDCalcClass.GetExpendPt(stairRunLayer, -vlineVert, 4)
            ' Casts 4 feet horizontally backwards to find the back face of the run under this
            ' point. If that misses too, the bar is skipped.
            Dim bwlineEnd As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(Line.CreateBound(stairRunLayer, bwlinestart), stairRun.solid)
            If ThreeDCalcClass.IsXYZDblNothing(bwlineEnd) Then Continue For


            Dim baseXyz() As XYZ = Nothing
            Dim xyz() As XYZ = Nothing
            Dim xxDjStr As String = tmpCalcFormu
            '如果上端没有接平台的话---直接在设置一个弯折长度,作为弯折长度
            Dim nodeCalc As NodeCalcClass = Nothing
            ' With no lower landing, the bar either gets a horizontal tail to the back face or
            ' runs straight.
            If PreLandClass Is Nothing Then
                Dim xxLen1 As Double = Math.Round(ThreeDCalcClass.CalcDistance(stairRunLayer, bwlineEnd))
                ' A tail is added only when there is room for it: more than 4.5 diameters with a
                ' hook, or at least 3 diameters without one, beyond the cover. For example, with d
                ' = 10 and no hook, a gap of 45 mm and cover 15 leave 30, so the tail is added.
                If (addHook AndAlso xxLen1 - tdbhc > 4.5 * reinInfo.zj) OrElse (Not addHook AndAlso xxLen1 - tdbhc >= 3 * reinInfo.zj) Then
                    bwlineEnd = ThreeDCalcClass.GetExpendPt(bwlineEnd, vlineVert, tdbhc / 304.8)
                    ' Keeps the total bar length at tmpCalcLen by taking the tail from the sloped
                    ' leg. For example, 3000 - 200 + 15 = 2815 mm.
                    Dim calcLen As Double = Math.Round(tmpCalcLen - xxLen1 + tdbhc)
                    Dim ep = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, calcLen / 304.8)
                    xyz = {bwlineEnd, stairRunLayer, ep}
                    ' The bend point goes into the distribution-bar base only when the tail is
                    ' longer than the JM value.
                    If xxLen1 > reinInfo.JM Then
                        baseXyz = {bwlineEnd, stairRunLayer, ep}
                    Else
                        baseXyz = {stairRunLayer, ep}
                    End If
                Else
                    ' There is no room for a tail, so the bar is a straight sloped segment of the
                    ' formula length.
                    Dim ep = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, tmpCalcLen / 304.8)
                    xyz = {stairRunLayer, ep}
                    baseXyz = {stairRunLayer, ep}
                End If
            Else
                ' Landing top lowered by the step thickness, the landing cover and the bar
                ' diameter, converted to feet.
                Dim maxZ1 As Double = PreLandClass.maxZ - (tbHou + ptbbhc + reinInfo.zj) / 304.8
                Dim xxLen1 = (maxZ1 - stairRunLayer.Z) / para.CosValue * 304.8
                Dim baseXyz1 = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, xxLen1 / 304.8)

                '计算根部区域，支座与斜板顶部是否有相交
                Dim xxLen2 As Double = Math.Round(ThreeDCalcClass.CalcDistance(bwlineEnd, stairRunLayer))
                ' When the back face is closer than one cover-plus-diameter slope step, there is
                ' no horizontal leg. The start is pulled back down the slope instead and the bar
                ' is anchored into the landing along the slope.
                If xxLen2 < (tdbhc + reinInfo.zj) / para.SinValue Then
                    stairRunLayer = ThreeDCalcClass.GetExpendPt(stairRunLayer, -para.lineVert, (tdbhc + reinInfo.zj) / para.SinValue / 304.8)
                    Dim epPt = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, tmpCalcLen / 304.8)
                    xyz = {stairRunLayer, epPt}

                    '如果是牛腿的话,第一根需要设置两个数据
                    nodeCalc = Set_Node_AnchorLowerLand(stairRunLayer, -para.lineVert, reinInfo, PreLandClass, style, addHook)
                Else
                    ' Otherwise the horizontal leg to bwlineEnd is subtracted so that the total
                    ' stays at tmpCalcLen, and the anchorage starts at the back face.
                    Dim calcLen As Double = tmpCalcLen - xxLen2
                    Dim ep = ThreeDCalcClass.GetExpendPt(stairRunLayer, para.lineVert, calcLen / 304.8)
                    xyz = {bwlineEnd, stairRunLayer, ep}
                    '如果是牛腿的话,第一根需要设置两个数据
                    nodeCalc = Set_Node_AnchorLowerLand(bwlineEnd, -vlineVert, reinInfo, PreLandClass, style, addHook)
                End If

                ' A level inside the landing just above its bottom plus the step thickness; the
                ' extra 0.05 feet keeps the vertical line starting above that plane.
                Dim zz1 As Double = (PreLandClass.maxZ - (PreLandClass.Height - tbHou) / 304.8) + 0.05
                ' Drops a vertical line from that level to the bar start and takes its hit on the
                ' run solid as the first base point for the distribution bars.
                Dim pt = CalcLineSolidIntersectPt(Me, Line.CreateBound(New XYZ(stairRunLayer.X, stairRunLayer.Y, zz1), stairRunLayer), stairRun.solid, True)
                baseXyz = {pt, xyz(xyz.Length - 1)}
            End If

            '计算梯段钢筋局部坐标值
            If fbjArr Is Nothing Then
                ' Only the first bar that reaches this point sets fbjArr, because later bars find
                ' it already assigned.
                fbjArr = baseXyz
            End If

            ' Builds the end anchorage at the bar's last point, directed along -bevalVert with the
            ' run's StrudDeep.
            Dim fwjWz As NodeCalcClass = Set_FwjWz(xyz(xyz.Length - 1), -para.bevalVert, stairRun.StrudDeep)
            Dim xyzLst = New List(Of XYZ)
            xyzLst = xyz.ToList
            SetRebarJsJ(xyzLst, xxDjStr, tdXgstr, nodeCalc, fwjWz)
            '如果是改写方式,即梯段勾需要同时设置-则梯段的起始弯折方向改为向下
            If xyzLst.Count = 4 Then
                ' Four points after SetRebarJsJ means end bends were added on both sides, so the
                ' end hook is turned to the right.
                eHooko = RebarHookOrientation.Right
            End If
            Dim reBarName As String = name + gjName
            CalcNewRebar(reinInfo.gjxx, reBarName, gjName, reinInfo.zj, reinInfo.lb, Me.ClassName, Me.ClassName, reinInfo.djType,
                           xyzLst, xxDjStr, tdXgstr, reinInfo.barType, 1, calcFormu, 0, Nothing, addHook, BZLDJ, BZLDJ, RebarStyle.Standard, sHooko, eHooko, False, Nothing, True)

        Next

        '根据移动方向计算相应的偏移量
        SetFbjArrOffset(fbjArr, -para.moveVert, moveup)

    End Sub

    ''' <summary>
    ''' Places the bars that run from the lower support to the upper end. The lower end is anchored
    ''' into a landing girder or extended into the landing, and the upper end into the upper girder
    ''' when it can be anchored. Afterwards fbjArr is always replaced with two or three base points
    ''' for the distribution bars.
    ''' </summary>
    Private Sub Set_New_StairRun_BT_TBDJ(gjxx As String, gjName As String, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass,
                                         para As StairCalcParaClass, PreLandClass As StairLandClass, ByRef fbjArr() As XYZ)
        '   踏步标斜-楼梯上垂-板式楼梯计算程序 主要用于绘制梯段，平台，及楼层连接构件的配筋信息
        Dim leftRightRein As RebarEngine.RemainGjClass = Nothing
        Dim oneisoffset As Double = 0
        Dim xyNum As Integer = 0
        ' Uses the bottom edge distance, whereas the bars placed above use GetTDUpQBJL.
        Dim moveup As String = GetTDBottomQBJL()
        Dim reinInfoArr As ReinInfoAnalyClass() = Nothing
        If Not AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, moveup, reinInfoArr, oneisoffset, leftRightRein, 2) Then Exit Sub
        xyNum = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, moveup)
        Dim calcFormu As String = SetNumericalCalculationFormula(calcAccuracy,
            PZPJGS + "¡ý" & " + " & stairRun.tdWidth & "-" & TEDDJ & "-" & moveup & "-" & XDWZYZHD & "-" & reinInfoArr(0).JM)

        Dim sHooko As RebarHookOrientation = RebarHookOrientation.Left
        Dim eHooko As RebarHookOrientation = RebarHookOrientation.Left
        Dim vlineVert = New XYZ(para.lineVert.X, para.lineVert.Y, 0)

        '跟踪一下斜板底部最小的突出梁的长度
        Dim minFtj As Double = Double.MaxValue
        ' Base line start without any layout offset, taken from the first bar that reaches the
        ' bookkeeping below.
        Dim minFtjStartXyz As XYZ = Nothing
        ' Starts at endXyz and is pulled in whenever a shorter bar is found, so the distribution
        ' line ends no further than the shortest bar.
        Dim maxEndXyz As XYZ = endXyz
        For i As Integer = 0 To xyNum - 1
            '用来存储梯段信息
            sHooko = RebarHookOrientation.Left
            eHooko = RebarHookOrientation.Left
            Dim idx As Integer = i Mod 2
            Dim reinInfo As ReinInfoAnalyClass = reinInfoArr(idx)
            Dim addHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)

            Dim moveVertLen As Double = RemainGjClass.CalcLayoutMoveLen(i, xyNum, reinInfo.zj, oneisoffset, leftRightRein)
            ' Both ends of the bar are shifted sideways by the same layout offset, so every bar is
            ' parallel to startXyz–endXyz.
            Dim bwLineStart As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveVertLen / 304.8)
            Dim bwLineEnd As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveVertLen / 304.8)

            '布置梯段板上面的钢筋的时候,需要知道梯段跟平台板相交的情况,求的主要是根部支座的情况
            Dim stairPTPt As XYZ = Nothing
            Dim preNodeCalc As NodeCalcClass = Nothing
            Dim intersectPt As XYZ = Nothing

            ' With no landing, a horizontal tail is added only when the run extends more than
            ' cover + 25 mm behind the start. This also excludes negative or tiny lengths.
            If PreLandClass Is Nothing Then
                '如果没有平台板的话 首先偏移时要求是参照梯跑底部到平台板的距离的时候，用到第一个点 
                Dim bwlineStart1 As New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z)
                Dim temlen As Double = GetStairRunSPLen(startXyz, bwlineStart1, stairRun.solid)
                If temlen > tdbhc + 25 Then
                    '有可能计算出来时负数等 所以要根据条件限制一下在进行下面的计算
                    Dim extendLen As Double = (temlen - tdbhc)
                    stairPTPt = ThreeDCalcClass.GetExpendPt(bwLineStart, -vlineVert, extendLen / 304.8)
                End If
            Else
                ' Landing top lowered by (Height - tdbhc), i.e. a level tdbhc above the landing
                ' bottom.
                Dim Landmaxz As Double = PreLandClass.maxZ - (PreLandClass.Height - tdbhc) / 304.8
                '如果有平台板的话，首先要吧层头的点复制到平台板中 
                Dim vectorLen As Double = (bwLineStart.Z - Landmaxz) / para.CosValue * 304.8
                ' Slides the bar start down the slope until it reaches that landing level.
                ' vectorLen is the vertical drop divided by CosValue.
                bwLineStart = ThreeDCalcClass.GetExpendPt(bwLineStart, -para.lineVert, vectorLen / 304.8)

                '已上方向的扩的一点用来找平台板上面的点
                Dim extendPt As XYZ = ThreeDCalcClass.GetExpendPt(bwLineStart, -vlineVert, (stairRun.tbWidth + PreLandClass.maxMbrLen) / 304.8 + 1)
                ' Casts horizontally backwards over the step width plus the landing's maxMbrLen,
                ' plus 1 foot, onto the landing solid. Bars that miss the landing are skipped.
                Dim newIntesPt As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(Line.CreateBound(extendPt, bwLineStart), PreLandClass.solid)
                If ThreeDCalcClass.IsXYZDblNothing(newIntesPt) Then Continue For
                Dim BeamPOintLst As Collection = GetStairLandingGirder(PreLandClass, TransformGraphy.XYToPointDouble(bwLineStart), TransformGraphy.XYToPointDouble(extendPt))
                Dim newIntersectline As XYZ = Nothing
                Dim stairPTGirder As GirderInfoClass = Nothing
                ' If the backward line hits a landing girder, the bar is anchored into that girder
                ' without a bend. intersectPt becomes whichever hit is nearer to the bar start.
                If GetCurveToSolidRemote(BeamPOintLst, Line.CreateBound(bwLineStart, extendPt), stairPTGirder, newIntersectline) Then
                    '如果与梁有碰撞,先假设这个碰撞点就是墙体内侧点
                    stairPTPt = newIntersectline
                    Dim vect As XYZ = stairPTPt - bwLineStart
                    preNodeCalc = Set_Node_AnchorLowerBeam_NoBend(stairPTPt, reinInfo, vect, style, stairPTGirder, addHook, False)
                    If ThreeDCalcClass.CalcDistance(bwLineStart, stairPTPt) > ThreeDCalcClass.CalcDistance(bwLineStart, newIntesPt) Then
                        intersectPt = newIntesPt
                    Else
                        intersectPt = stairPTPt
                    End If
                Else

                    ' Without a girder, the bar ends at the landing hit moved forward by the
                    ' landing cover.
                    stairPTPt = ThreeDCalcClass.GetExpendPt(newIntesPt, vlineVert, ptbbhc / 304.8)
                    intersectPt = newIntesPt
                End If
            End If

            '然后接下来布置梯段跟梁相交的端头-这个时候使用是上面的点,并不是两者的交点
            Dim upBeamNodeCalc As NodeCalcClass = Nothing
            ' The upper end is anchored only when the run's upper girder is known and the bar
            ' actually reaches into its solid.
            If IsCanGetGirderInfo(stairRun.UpGrider) Then
                Dim upGirder As GirderInfoClass = IntersectEleDic(stairRun.UpGrider.Id.IntegerValue)
                If WhetherAnchorGirder(bwLineEnd, bwLineStart, upGirder.solid) Then
                    upBeamNodeCalc = Set_Node_AnchorUpperBeam_NoBend(bwLineEnd, reinInfo, para.lineVert, style, upGirder, addHook, True)
                End If
            End If

            ' The bar is stairPTPt (when found), then the start, then the end, giving a two- or
            ' three-point shape.
            Dim ptList As New List(Of XYZ)
            If Not ThreeDCalcClass.IsXYZDblNothing(stairPTPt) Then ptList.Add(stairPTPt)
            ptList.Add(bwLineStart)
            ptList.Add(bwLineEnd)

            ' Only the first bar that gets here sets this point, and its lateral offset is removed
            ' so the point lies on the unshifted start line.
            If ThreeDCalcClass.IsXYZDblNothing(minFtjStartXyz) Then minFtjStartXyz = ThreeDCalcClass.GetExpendPt(bwLineStart, -para.moveVert, moveVertLen / 304.8)
            '判断一下intersectPt和stairPTPt 是否有点不为空
            If Not ThreeDCalcClass.IsXYZDblNothing(intersectPt) Then
                Dim proLen As Double = ThreeDCalcClass.CalcDistance(intersectPt, bwLineStart)
                ' Only protrusions longer than 100 mm count. An L-shaped landing keeps the
                ' smallest of them; otherwise the largest is kept.
                If proLen > 100 Then
                    If JudgeLangShape(PreLandClass) Then
                        If proLen < minFtj Then minFtj = proLen
                    Else
                        If minFtj = Double.MaxValue OrElse proLen > minFtj Then minFtj = proLen
                    End If
                End If
            End If

            '如果有有序标间距不对称的情况
            If ThreeDCalcClass.CalcDistance(bwLineStart, bwLineEnd) < ThreeDCalcClass.CalcDistance(startXyz, maxEndXyz) Then
                ' Replaces maxEndXyz with this bar's end, with the offset removed, whenever this
                ' bar is shorter than the current base span.
                maxEndXyz = ThreeDCalcClass.GetExpendPt(bwLineEnd, -para.moveVert, moveVertLen / 304.8)
            End If
            ' Hook directions depend on which ends got a two-point anchorage node.
            Set_BT_TBDJ_HookOri(sHooko, eHooko, preNodeCalc, upBeamNodeCalc)

            Dim xxDjStr As String = ""
            Dim XgStr As String = ""
            ' Fills the length and formula strings from the points and both anchorage nodes.
            SetRebarJsJ(ptList, xxDjStr, XgStr, preNodeCalc, upBeamNodeCalc)
            Dim reBarName As String = name + gjName
            CalcNewRebar(reinInfo.gjxx, reBarName, gjName, reinInfo.zj, reinInfo.lb, Me.ClassName, Me.ClassName, reinInfo.djType,
                           ptList, xxDjStr, XgStr, reinInfo.barType, 1, calcFormu, 0, Nothing, addHook, BZLDJ, BZLDJ, RebarStyle.Standard, sHooko, eHooko, True, Nothing, True)

        Next

        ' 保留斜板底部最小的突出梁的长度,如果有碰撞点,则附加钢筋增加一根长边搭边筋
        If minFtj <> Double.MaxValue Then
            ' A protrusion was found, so the distribution base gets a leading point that far back
            ' horizontally from minFtjStartXyz.
            ReDim fbjArr(2)
            Dim ps As XYZ = ThreeDCalcClass.GetExpendPt(minFtjStartXyz, -vlineVert, minFtj / 304.8)
            fbjArr = {ps, minFtjStartXyz, maxEndXyz}
        Else
            ' No protrusion was found, so the base is just the start and end lines.
            ReDim fbjArr(1)
            fbjArr = {minFtjStartXyz, maxEndXyz}
        End If

        '根据移动方向计算相应的偏移量
        SetFbjArrOffset(fbjArr, -para.moveVert, moveup)
    End Sub

    ''' <summary>
    ''' Sets the end hook to Right when exactly one of the two nodes has a two-point anchorage. When
    ''' both have one, or neither does, eHooko stays as passed in, and sHooko is never changed. For
    ''' example, begNode with 2 points and endNode Nothing gives Right.
    ''' </summary>
    Private Sub Set_BT_TBDJ_HookOri(ByRef sHooko As RebarHookOrientation, ByRef eHooko As RebarHookOrientation, begNode As NodeCalcClass, endNode As NodeCalcClass)
        '布置图片中标注的纵向受力筋时,需要根据起始端头,终点端头是否有梁,从而修改弯折方向,即开口向上或者是开口向下  20230411
        Dim startXyzLen As Integer = 0
        Dim endXyzLen As Integer = 0

        If begNode IsNot Nothing Then startXyzLen = begNode.arrXyz.Length
        If endNode IsNot Nothing Then endXyzLen = endNode.arrXyz.Length

        '如果起始点有支座的话
        If startXyzLen = 2 AndAlso Not endXyzLen = 2 Then
            eHooko = RebarHookOrientation.Right
        End If

        '如果终点有支座的话
        If Not startXyzLen = 2 AndAlso endXyzLen = 2 Then
            eHooko = RebarHookOrientation.Right
        End If
    End Sub

    ''' <summary>
    ''' Places a double-layer, two-way rebar layout on a plate stair run. The main bars and their
    ''' middle distribution bars go in first, then the upper support bars, and then the lower
    ''' support bars when a lower landing exists. Each support group gets distribution bars only
    ''' when its placing call returned base points.
    ''' </summary>
    Private Sub Arrange_SWSX_BT(stairRun As StairRunClass, calcPara As StairCalcParaClass, paraCol As Collection, Optional style As String = "双网双向-BT")
        Dim lnLen As Double = Math.Round(stairRun.len)
        Dim PreLandClass As StairLandClass = stairRun.PreLandClass
        If PreLandClass IsNot Nothing Then lnLen = Math.Round(CalcLnLength(calcPara, stairRun, PreLandClass, True) + stairRun.len)

        ' Start offset is the run's offsetHeight minus the cover measured along the slope,
        ' converted to feet.
        Dim offsetValue As Double = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        Dim startPt As XYZ = Nothing
        Dim endPt As XYZ = Nothing
        CalcStartAndEndXyz(offsetValue, calcPara, startPt, endPt, CalcDiffLen(tbHou, calcPara))
        Dim fbjArr() As XYZ = Nothing
        Dim gjxx As String = paraCol("梯段受力筋").ToString
        ' fbjArr comes back holding the distribution base line from the main bars. It stays
        ' Nothing only if the call returns early.
        Set_New_StairRun_BT_TBDJ(gjxx, "梯段钢筋", style, startPt, endPt, stairRun, calcPara, PreLandClass, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim gjxx1 As String = paraCol("中板分布筋").ToString
            Set_StairRun_BT_Fbj(gjxx1, "中板分布筋", startPt, fbjArr, stairRun, PreLandClass, calcPara, True)
        End If

        Dim tbsbgjxx As String = paraCol("上下板钢筋").ToString
        ' The support bars restart from a cover-only offset with no extra extension at the ends.
        offsetValue = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(offsetValue, calcPara, startPt, endPt, 0)
        '20230318-因为受力筋已经布置,所以开始点和终点应该不再进行向两头扩(将梯跑的长度延长)
        CalcStartAndEnd(stairRun, calcPara, startPt, endPt)

        ' Reset before each support group, so the Nothing checks below reflect only the call just
        ' made.
        fbjArr = Nothing
        '若有下支座，上层支座，则计算上支座支座边筋及附加筋
        Dim gjxx2 As String = paraCol("上下板钢筋").ToString
        ' The two values passed next, {0, tdbhc}, put the cover on the second side here; the lower
        ' group passes them reversed.
        Arrange_New_SWSX_TBSBZJ2(gjxx2, "梯段上部钢筋", style, startPt, endPt, stairRun, calcPara, PreLandClass, fbjArr)
        If fbjArr IsNot Nothing Then
            '设置上部钢筋
            Set_Stair_Fbj(tbsbgjxx, "上下板钢筋", startPt, fbjArr(0), fbjArr(1), {0, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        fbjArr = Nothing

        '如有下支座，才计算计算下部支座部分钢筋及附加筋
        If PreLandClass IsNot Nothing Then
            ' The lower support bars exist only when there is a landing below to anchor into.
            Dim gjxx3 As String = paraCol("上下板钢筋").ToString
            Arrange_New_SWSX_TBSBZJ1(gjxx3, "梯段下部钢筋", style, startPt, endPt, stairRun, calcPara, PreLandClass, fbjArr)
            If fbjArr IsNot Nothing Then
                '设置下部钢筋
                Set_Stair_Fbj(tbsbgjxx, "上下板钢筋", startPt, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, calcPara, PreLandClass, 2, False, XYZ.BasisZ)
            End If
        End If
    End Sub
#End Region

End Class
