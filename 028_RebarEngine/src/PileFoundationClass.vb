' Generates the reinforcement of a circular pile foundation and registers each bar set, with its
' numeric and named length formulas, in the calculation document's results. Calc runs the steps in
' a fixed order. The spiral step writes its diameter into zjArr(0), the longitudinal step appends
' its largest bar diameter as zjArr(1), and the stiffening hoop step reads both to set its inset
' radius. Spiral, longitudinal and stiffening bars are built as 3D helix shapes or curves, placed
' from the pile's top block bounding box and top elevation. The wall, enlarged-head and collar
' bars of manually dug piles are recorded only as counts and length expressions. The bar methods
' read the element held in pCEle, which Calc assigns before anything else.
Imports RebarEngine.Calculate
Imports CxGeometryLib
Imports CadLib
Imports GraphicsMathLib
Imports CXSolidClass
Imports RebarEngine.PubModule

Public Class PileFoundationClass
    Inherits CptCalBase

    ''' <summary>
    ''' Holds one longitudinal bar family, either full-length or partial-length, after parsing so
    ''' the placement loop can switch between the two. A family whose text is blank or unparsable
    ''' keeps count 0 and length 0, so it adds no bars.
    ''' </summary>
    Private Class TCGJClass
        '钢筋根数
        Public Property gs As Integer = 0
        '钢筋信息
        Public Property gjxx As String = ""
        '钢筋直径
        Public Property zj As Double = 0
        '类别
        Public Property lb As String = ""
        '钢筋长
        Public Property len As Double = 0
        '钢筋名称
        Public Property name As String = ""
        '弯勾类型
        Public Property djType As String = ""
    End Class

    ''' <summary>
    ''' Current pile element, cast from CBase at the start of Calc; the bar methods read it, so none
    ''' of them may run before Calc sets it.
    ''' </summary>
    Dim pCEle As Calculate.CalPileFoundation = Nothing
    ''' <summary>
    ''' Rounding mode for stirrup and wall-bar counts. It goes both to SetNumericalValueByPrecision
    ''' for the number and to SetNumericalCalculationFormula for the displayed formula, so the two
    ''' agree.
    ''' </summary>
    Dim calcAccuracy As String = "向上取整+1"
    '计算
    Public Overrides Sub Calc()
        pCEle = CBase
        If BoolIsValidPileFoundation() = False Then Exit Sub
        ' Piles whose full-length cage (TCGJC) is under 100 get no bars at all, and the
        ' other-steel ratio step at the end is skipped too.
        If pCEle.TCGJC < 100.0 Then Exit Sub

        ' Filled by the spiral step (index 0, the spiral diameter) and extended by the
        ' longitudinal step (index 1, the largest longitudinal diameter). The stiffening hoop step
        ' needs both entries, so these three calls must stay in this order.
        Dim zjArr() As Double = Nothing
        '1.螺旋箍筋
        CreateSpiralRebar(zjArr)
        '2.布置纵筋
        CreatePolingCJ(zjArr)
        '3.加劲箍
        CreateStiffenHoopRebar(zjArr)
        '4.人工挖孔灌注桩 护壁与护筒钢筋
        If pCEle.ClassName.Equals("人工挖孔灌注桩") Then
            ' Wall, enlarged-head and collar bars are added only for the manually dug pile class,
            ' and they use the same top block for the pile diameter.
            ManualHollowingPile(pCEle.TopObj)
        End If
        '5.计算其他钢筋比例
        CalcOtherSteelResult(pCEle, pCEle.Kzdj, pCEle.Tqd, pCEle.JTBFL, "基础")
    End Sub

    ''' <summary>
    ''' Rejects non-circular sections and elements without a solid, reporting the reason through
    ''' CalDoc.JudgeBox so that Calc stops without placing bars.
    ''' </summary>
    Private Function BoolIsValidPileFoundation() As Boolean
        If pCEle.JMXZ <> "圆形" Then
            CalDoc.JudgeBox("截面形状不为圆形，无法布置桩基！", pCEle)
            Return False
        End If
        If pCEle.mCalSolid Is Nothing Then
            CalDoc.JudgeBox("该形状桩基无法布置！", pCEle)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 创建螺旋箍筋
    ''' </summary>
    ''' <param name="zjArr">两个值,第一个表示螺旋箍筋直径,第二个表示主筋直径</param>
    Private Sub CreateSpiralRebar(ByRef zjArr() As Double)
        '-------------------------------获取螺旋箍筋、附加的箍筋信息数据-----------------------------------
        '数组长度
        ReDim zjArr(0)
        ' Reset so that later steps see 0 for the spiral diameter when the spiral text is missing
        ' or cannot be parsed.
        zjArr(0) = 0
        '螺旋箍筋信息 gjxx  如gjxx:=C18@200   gjxx=@100
        Dim gjxx As String = pCEle.GetProItemValueByName("LXGJ")
        If String.IsNullOrWhiteSpace(gjxx) = True Then Exit Sub
        Dim reinInfo As ReinInfoAnalyClass = AnalyRebarInfo(gjxx)
        If reinInfo Is Nothing Then Exit Sub
        '-------------------------------计算螺旋箍筋、附加的箍筋信息数据-----------------------------------
        Dim topObj As GraphicsBlock = pCEle.TopObj
        Dim zjBhc As Double = pCEle.ZjBhc
        Dim bhc As Double = pCEle.Bhc
        Dim lb As String = reinInfo.lb
        Dim zj As Double = reinInfo.zj
        ' The parsed diameter is stored before the remaining early exits, so the later steps still
        ' see it even if no spiral ends up placed.
        zjArr(0) = zj
        '计算起步距离
        Dim qbjl As Double = CalcQbjl(pCEle.GetCalcSetValueByName("桩基_JJGJQBJL"), zj, zjBhc, 0, False)
        '计算螺旋箍筋基点,圆中心右上点
        Dim basePt As New PointDouble(topObj.DblMbr.XMin + bhc, topObj.DblMbr.YMin + bhc)
        ' Helix radius is the bounding-box radius minus the cover, rounded to a whole number.
        Dim r As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) - bhc)
        If ComponentMath.IsPtDblNothing(basePt) Then Exit Sub
        Dim zjc As Double = pCEle.TCGJC
        If zjc <= 0 Then Exit Sub
        '计算钢筋弯钩调整值
        Dim wgtz As JssResult = GetSingleWGTZ(135, zj, lb, pCEle.Kzdj, "箍筋")
        Dim gj1Express As String = "" '第一段钢筋表达式
        Dim gj2Express As String = "" '第二段钢筋表达式
        ' Pile diameter, taken as twice the box radius and rounded. It is the d value for the
        ' dense-zone length formula and the diameter used in the numeric length expressions.
        Dim gjRoundR As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) * 2)
        Dim blxgjSpace As Double = reinInfo.JM
        Dim jmLen As Double = 0, jmdJmLen As Double = 0, ptLen As Double = 0
        Dim bottomBhc As Double = 0
        ' Bottom cover is deducted only when the cage runs the full pile height; otherwise it
        ' stays 0.
        If zjc = pCEle.Height Then bottomBhc = zjBhc
        Dim sjArgs As New JssMapData({"d", "l"}, New Object() {gjRoundR, pCEle.Height}, False)       '数据
        '有附加箍筋  有附加的箍筋时的布置情况与原来的布置情况有些不同  需另外考虑
        If reinInfo.FJM <> 0 Then
            jmLen = reinInfo.FJM
            jmdJmLen = CalcFormulaValue(pCEle.GetCalcSetValueByName("桩基_LXGJJMQCD"), sjArgs).Value
            Dim layoutLen As String = "通长钢筋长"
            ' The dense zone cannot exceed the cage; when it reaches the cage length, ptLen stays
            ' 0 and only the dense segment is laid. Example: cage 10000, dense zone 4000, start
            ' distance 50 and no bottom cover give ptLen = 10000-4000-50 = 5950.
            If jmdJmLen >= zjc Then
                jmdJmLen = zjc
            Else
                ptLen = zjc - jmdJmLen - qbjl - bottomBhc
            End If
            '加密钢筋与附加箍筋
            If jmdJmLen > 0 AndAlso ptLen > 0 Then
                ' Dense zone minus the start distance, kept as text so that the numeric formula
                ' shows the subtraction.
                Dim jmdJmLenExpress As String = "(" & jmdJmLen & "-" & qbjl & ")"
                gj2Express = "Ceil((螺旋箍筋加密区长度-起步距离) / 加密区间距)*【Sqrt((Pi*(桩直径-2*保护层+2*螺旋箍筋直径))^2+加密区间距^2)】" &
                             "+Ceil(螺旋箍筋非加密区长度/非加密区间距)*【Sqrt((Pi*(桩直径-2*保护层+2*螺旋箍筋直径))^2+非加密区间距^2)】" &
                             "+3*Pi*（桩直径-2*保护层+2*螺旋箍筋直径）" &
                             "+2*弯钩调整值"
                ' Same formula as gj2Express but with the numbers substituted; gj2Express carries
                ' the parameter names for display.
                gj1Express = "Ceil(" & jmdJmLenExpress & "/" & blxgjSpace & ")*【Sqrt((Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & "))^2+" & blxgjSpace & "^2)】" &
                             "+Ceil(" & ptLen & "/" & jmLen & ")*【Sqrt((Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & "))^2+" & jmLen & "^2)】" &
                             "+3*Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & ")" &
                             "+2*(" & wgtz.Express & ")"
            ElseIf jmdJmLen > 0 AndAlso ptLen <= 0 Then
                If zjc = pCEle.Height Then layoutLen = "桩长"
                gj2Express = "3*Pi*(桩直径-2*保护层+2*螺旋箍筋直径)+【Sqrt((Pi*(桩直径-2*保护层+2*螺旋箍筋直径))^2+加密区间距^2)】*((" & layoutLen & "-2*保护层)/加密区间距)+2*弯钩调整值"
                gj1Express = "3*Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & ")" &
                             "+【Sqrt((Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & "))^2+" & blxgjSpace & "^2)】*" & "((" & jmdJmLen & "-2*" & zjBhc & ")/" & blxgjSpace & ")" &
                             "+2*(" & wgtz.Express & ")"
            ElseIf ptLen > 0 AndAlso jmdJmLen <= 0 Then
                If zjc = pCEle.Height Then layoutLen = "桩长"
                gj2Express = "3*Pi*(桩直径-2*保护层+2*螺旋箍筋直径)+【Sqrt((Pi*(桩直径-2*保护层+2*螺旋箍筋直径))^2+非加密区间距^2)】*((" & layoutLen & "-2*保护层)/非加密区间距)+2*弯钩调整值"
                gj1Express = "3*Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & ")" &
                             "+【Sqrt((Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & "))^2+" & jmLen & "^2)】*" & "((" & ptLen & "-2*" & zjBhc & ")/" & jmLen & ")" &
                             "+2*(" & wgtz.Express & ")"
            End If
        Else '无附加箍筋
            ' Without a second pitch, the whole cage less bottom cover and start distance is
            ' treated as the dense zone with pitch JM. ptLen and jmLen stay 0, which gives segment
            ' 1 zero height and zero pitch.
            jmdJmLen = zjc - bottomBhc - qbjl
            Dim layoutLen As String = "通长钢筋长"
            If zjc = pCEle.Height Then layoutLen = "桩长"
            gj2Express = "3*Pi*(桩直径-2*保护层+2*螺旋箍筋直径)+【Sqrt((Pi*(桩直径-2*保护层+2*螺旋箍筋直径))^2+螺旋箍筋间距^2)】*((" & layoutLen & "-2*保护层)/螺旋箍筋间距)+2*弯钩调整值"

            gj1Express = "3*Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & ")+【Sqrt((Pi*(" & gjRoundR & "-2*" & zjBhc & "+2*" & zj & "))^2+" & blxgjSpace & "^2)】*((" & zjc & "-2*" & zjBhc & ")/" & blxgjSpace & ")+2*(" & wgtz.Express & ")"
        End If

        '第一段螺旋箍筋相对基点的桩顶高度
        Dim pileTopHeight As Double = pCEle.PileTopHeight
        ' Default shape name, kept when a single segment carries the whole spiral; the two-zone
        ' case swaps in split upper and lower hook shapes.
        Dim gjType As String = "53弯钩"
        Dim beginLevelVertNum As Integer = 0
        Dim endLevelVertNum As Integer = 0
        Dim gjxx2 As String = ""
        Dim gjxx3 As String = ""
        Dim beginHookResult As JssResult = Nothing, endHookResult As JssResult = Nothing
        Dim gjType2 As String = "53弯钩"
        Dim beginLevelVertNum2 As Integer = 0
        Dim endLevelVertNum2 As Integer = 0
        Dim gjxx2Two As String = ""
        Dim gjxx3Two As String = ""
        Dim beginHookResultTwo As JssResult = Nothing, endHookResultTwo As JssResult = Nothing
        ' Decides which segment carries the flat end turns and 135° hooks. With both zones,
        ' segment 1 (lower) takes the start hook and two top flat turns, and segment 2 (upper)
        ' takes one bottom flat turn and the end hook. With only the lower zone, segment 1 takes
        ' both; otherwise segment 2 does.
        If (jmdJmLen - qbjl > 0 AndAlso ptLen > 0) Then
            endLevelVertNum = 2
            beginLevelVertNum2 = 1
            beginHookResult = wgtz
            endHookResultTwo = wgtz
            gjxx2 = "箍筋-135"
            gjxx3Two = "箍筋-135"
            gjType = "53上弯钩"
            gjType2 = "53下弯钩"
        ElseIf ptLen > 0 Then
            endLevelVertNum = 2
            beginLevelVertNum = 1
            gjxx3 = "箍筋-135"
            gjxx2 = "箍筋-135"
            beginHookResult = wgtz
            endHookResult = wgtz
        Else
            endLevelVertNum2 = 2
            beginLevelVertNum2 = 1
            gjxx2Two = "箍筋-135"
            gjxx3Two = "箍筋-135"
            beginHookResultTwo = wgtz
            endHookResultTwo = wgtz
        End If
        ' Segment 1 (the non-dense zone) starts at the cage bottom, pileTopHeight - zjc, raised by
        ' the start distance and the bottom cover.
        Dim origin As New CxXYZ(basePt.X, basePt.Y, pileTopHeight - zjc + qbjl + bottomBhc)
        Dim xVec As New CxXYZ(2 * r, 0, 0)
        Dim yVec As New CxXYZ(0, 2 * r, 0)

        Dim CxParaStorage1 As New CxParaStorage
        ' Lengths (pitch, height and radius) are divided by 304.8 before they enter the parameter
        ' storage; turn counts are passed unscaled.
        CxParaStorage1.AddParameter("螺距", JssParaCode.螺距, jmLen / 304.8)
        CxParaStorage1.AddParameter("底部面层匝数", JssParaCode.底部面层匝数, beginLevelVertNum)
        CxParaStorage1.AddParameter("顶部面层匝数", JssParaCode.顶部面层匝数, endLevelVertNum)
        CxParaStorage1.AddParameter("高度", JssParaCode.高度, ptLen / 304.8)
        CxParaStorage1.AddParameter("R", JssParaCode.R, r / 304.8)
        Dim rebarData1 As New CxRebarDataClass(CxRebarStyle.StirrupTie,
                                          gjType,
                                          origin, xVec, yVec, CxParaStorage1, 621,
                                          True, gjxx2, gjxx3)
        ' Segment 2 (the dense zone) starts jmdJmLen below the pile top and rises jmdJmLen - qbjl,
        ' so it stops one start distance below the top.
        origin = New CxXYZ(basePt.X, basePt.Y, pileTopHeight - jmdJmLen)
        Dim CxParaStorage2 As New CxParaStorage
        CxParaStorage2.AddParameter("螺距", JssParaCode.螺距, blxgjSpace / 304.8)
        CxParaStorage2.AddParameter("底部面层匝数", JssParaCode.底部面层匝数, beginLevelVertNum2)
        CxParaStorage2.AddParameter("顶部面层匝数", JssParaCode.顶部面层匝数, endLevelVertNum2)
        CxParaStorage2.AddParameter("高度", JssParaCode.高度, (jmdJmLen - qbjl) / 304.8)
        CxParaStorage2.AddParameter("R", JssParaCode.R, r / 304.8)
        Dim rebarData2 As New CxRebarDataClass(CxRebarStyle.StirrupTie,
                                          gjType2,
                                          origin, xVec, yVec, CxParaStorage2, 621,
                                          True, gjxx2Two, gjxx3Two)
        Dim shapeRebar1 As New CxShapeRebar, shapeRebar2 As New CxShapeRebar
        ' Each shape takes its hook results separately, so only the segment chosen above reports
        ' hook allowances at its ends.
        shapeRebar1.InitData(CxRebarStyle.StirrupTie, pCEle.Id, "螺旋箍筋", "螺旋箍筋", rebarData1.ShapeName, rebarData1.origin, rebarData1.xVec, rebarData1.yVec, rebarData1.BegHookStr, rebarData1.EndHookStr, rebarData1.ParaStorage)
        shapeRebar1.SetRebarHookResult(beginHookResult, endHookResult)
        shapeRebar2.InitData(CxRebarStyle.StirrupTie, pCEle.Id, "螺旋箍筋", "螺旋箍筋", rebarData2.ShapeName, rebarData2.origin, rebarData2.xVec, rebarData2.yVec, rebarData2.BegHookStr, rebarData2.EndHookStr, rebarData2.ParaStorage)
        shapeRebar2.SetRebarHookResult(beginHookResultTwo, endHookResultTwo)

        ' Both helix shapes go into one storage record, together with the spiral text, diameter,
        ' grade and the two length expressions.
        Dim storageData As New CxStorageData(New CxRebar() {shapeRebar1, shapeRebar2})
        storageData.SetCxSteelModule(pCEle, ClassName, pCEle.Id, pCEle.Name, "螺旋箍筋", gjxx, zj, lb, 621, gj1Express, gj2Express, 1, "", 0, "2*3.14*d", ClassName, reinInfo.djType, 0, 0)
        CalDoc.CalResultMgr.AddResultModule(storageData)
    End Sub

    Private Sub CreatePolingCJ(ByRef zjArr() As Double)
        ' Preserve keeps zjArr(0), the spiral diameter, which is needed for the bar circle radius
        ' below.
        ReDim Preserve zjArr(1)
        zjArr(1) = 0
        Dim tcgjxx As String = pCEle.GetProItemValueByName("TCZJ")
        Dim ftcgjxx As String = pCEle.GetProItemValueByName("FTCZJ")
        ' Nothing is placed when both bar texts are blank, and zjArr(1) then stays 0 for the hoop
        ' step.
        If String.IsNullOrWhiteSpace(tcgjxx) AndAlso String.IsNullOrWhiteSpace(ftcgjxx) Then Exit Sub
        Dim topObj As GraphicsBlock = pCEle.TopObj
        Dim downHeight As Double = pCEle.AbsoluteDownHeight
        Dim pileTopHeight As Double = pCEle.PileTopHeight
        Dim tcgjClass As New TCGJClass, ftcgjClass As New TCGJClass
        tcgjClass.gjxx = tcgjxx
        Dim tcgjReinInfo As ReinInfoAnalyClass = AnalyRebarInfo(tcgjClass.gjxx)
        If tcgjReinInfo IsNot Nothing Then
            tcgjClass.lb = tcgjReinInfo.lb
            tcgjClass.zj = tcgjReinInfo.zj
            tcgjClass.gs = tcgjReinInfo.gs
            ' Full-length bars take their length from TCGJC, while partial-length bars below use
            ' FTCGJC.
            tcgjClass.len = pCEle.TCGJC
            tcgjClass.djType = tcgjReinInfo.djType
            tcgjClass.name = "通长钢筋"
        End If
        ftcgjClass.gjxx = ftcgjxx
        Dim ftcgjReinInfo As ReinInfoAnalyClass = Nothing
        If ftcgjClass.gjxx.Length > 0 Then
            ftcgjReinInfo = AnalyRebarInfo(ftcgjClass.gjxx)
            If ftcgjReinInfo IsNot Nothing Then
                ftcgjClass.zj = ftcgjReinInfo.zj
                ftcgjClass.lb = ftcgjReinInfo.lb
                ftcgjClass.gs = ftcgjReinInfo.gs
                ftcgjClass.len = pCEle.FTCGJC
                ftcgjClass.djType = ftcgjReinInfo.djType
                ftcgjClass.name = "非通长钢筋"
            End If
        End If
        Dim bhc As Integer = pCEle.Bhc
        Dim lxgjZj As Double = zjArr(0)
        Dim basePt As PointDouble = ComponentMath.GetOriginPtByMbr(topObj.DblMbr)
        ' Radius of the circle of bar centres: box radius minus cover, spiral diameter and half
        ' the larger bar diameter, rounded. Example: radius 400, cover 50, spiral 8 and bars of 20
        ' give 400-50-8-10 = 332.
        Dim polingR As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) - bhc - lxgjZj - Math.Max(tcgjClass.zj, ftcgjClass.zj) / 2)
        '将纵筋最大直径赋值给JJGj直径
        zjArr(1) = Math.Max(tcgjClass.zj, ftcgjClass.zj)
        ' 0 marks a full-length bar and 1 a partial-length one, and the order spreads the smaller
        ' family evenly among the larger one around the ring.
        Dim sequence() As Integer = CalcCJsequence(tcgjClass.gs, ftcgjClass.gs)
        Dim otherClass As New TCGJClass, fourMoreExpress As String = ""
        '根据纵筋数量依次布置
        For i As Integer = 1 To tcgjClass.gs + ftcgjClass.gs
            If sequence(i - 1) = 0 Then
                otherClass = tcgjClass
                ' A full-length bar whose length equals the pile height is named as the pile
                ' length in the displayed formula.
                If otherClass.len = pCEle.Height Then
                    fourMoreExpress = "桩长"
                Else
                    fourMoreExpress = "通长钢筋长"
                End If
            Else
                otherClass = ftcgjClass
                fourMoreExpress = "非通长钢筋长"
            End If
            ' Skips a family that has no parsed length, such as a partial-length family whose text
            ' was blank.
            If otherClass.len <= 0 Then
                Continue For
            End If
            Dim reinLen As Double = Math.Round(otherClass.len) '纵筋长
            Dim zjBhc As Integer = pCEle.ZjBhc
            Dim fourMoreLenExpress As String = reinLen
            Dim expressName As String = fourMoreExpress
            ' A bar as long as the pile is shortened by the longitudinal cover, in the value, the
            ' numeric formula and the named formula alike.
            If reinLen = pCEle.Height Then
                expressName = fourMoreExpress & "-保护层"
                fourMoreLenExpress = fourMoreLenExpress & "-" & zjBhc
                reinLen = reinLen - zjBhc
            End If
            Dim shpRotateBasePt As PointDouble = ComponentMath.GetExtendPt(basePt, 360 * (i - 1) / (tcgjClass.gs + ftcgjClass.gs), polingR)
            Dim topPt As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(shpRotateBasePt, pileTopHeight)
            ' The bar hangs down from the pile top; the points run bottom to top, and the anchor
            ' is computed at the top point.
            Dim bottomPt As CxXYZ = topPt.GetExtendXyz(-CxXYZ.BasisZ, reinLen)
            Dim points As New List(Of CxXYZ)
            points.Add(bottomPt)
            points.Add(topPt)

            ' Outward radial direction of this bar. It is the bend direction for the anchor and,
            ' together with the bar axis, fixes the bar's plane.
            Dim tempDir As New CxXYZ(shpRotateBasePt.X - basePt.X, shpRotateBasePt.Y - basePt.Y, 0)
            tempDir = tempDir.Normalize()
            Dim addPt As CxXYZ = topPt.GetExtendXyz(tempDir, 1)

            ' Normal of the plane through the bar and its outward direction; its negation is the
            ' rotation axis for the inclined anchor and the plane vector of a straight bar.
            Dim axisZ As CxXYZ = GetLayerNormal({bottomPt, topPt, addPt}, Nothing)

            '**********************计算锚入长***************************
            '0.获取基础下的截面
            Dim listCross As List(Of CalBase) = CalDoc.OfCross(pCEle, "筏板基础", 10)
            ' The fourth option returns Nothing when the raft is too shallow, and that Nothing is
            ' passed on unchanged to the merge call.
            Dim tempExp As CxNodeExpressClass = CalcPolingNode(topPt, tempDir, otherClass.zj, otherClass.lb, -axisZ, listCross)

            CalculateTheMergeNodeExpress(otherClass.zj, otherClass.lb, Nothing, tempExp, points, fourMoreLenExpress, expressName)
            Dim begVec As CxXYZ = Nothing
            Dim orient As CxHookOrient = CxHookOrient.Left
            ' points.Count is checked after the merge step. Two points means a straight bar with
            ' an explicit plane vector; more points leave the vector Nothing and turn the start
            ' hook to the right.
            If points.Count = 2 Then
                begVec = -axisZ
            Else
                orient = CxHookOrient.Right
            End If
            '有无直锚
            Dim isAddZm As Boolean = False, zmGjType As String = ""
            ' Grades flagged by BoolIsAddHook get 180° hooks at both ends.
            If BoolIsAddHook(otherClass.lb, True) Then
                isAddZm = True
                zmGjType = "直筋-180"
            End If

            Dim curves As List(Of CxCurve) = CxStorageDataClass.TransXyzToCurve(points)

            Dim rebar As New CxRebarDataClass(CxRebarStyle.Standard, curves, begVec, 1, 0, isAddZm, zmGjType, zmGjType, orient, CxHookOrient.Left)
            CalcCxRebar(pCEle, rebar, ClassName, pCEle.Id, pCEle.Name, otherClass.name, otherClass.name, otherClass.gjxx, otherClass.zj, otherClass.lb, ClassName, otherClass.djType, fourMoreLenExpress, expressName, "", 0, 0, 0)
        Next
    End Sub

    ''' <summary>
    ''' Builds the ring order of full-length (0) and partial-length (1) bars. The larger family
    ''' fills runs of count or count+1, and one bar of the smaller family closes each run; the first
    ''' remain runs are the longer ones. Example: 5 and 2 give count 2, remain 1 and the order
    ''' 0,0,0,1,0,0,1. When the partial family is larger the roles swap and the result is inverted,
    ''' so 2 and 5 give 1,1,1,0,1,1,0.
    ''' </summary>
    Private Function CalcCJsequence(ByVal TCGS As Integer, ByVal FTCGS As Integer) As Integer()
        Dim rowNum As Integer = 0
        Dim colNum As Integer = 0
        Dim monIsT As Boolean = True
        Dim numsIdx As Integer = 0
        If TCGS >= FTCGS Then
            monIsT = True
            rowNum = TCGS
            colNum = FTCGS
            numsIdx = 0
        ElseIf TCGS < FTCGS Then
            monIsT = False
            rowNum = FTCGS
            colNum = TCGS
            numsIdx = 1
        End If

        ' Prefilled with the larger family's code, which is already the full answer when the
        ' smaller family is empty.
        Dim result As Integer() = New Integer(TCGS + FTCGS - 1) {} '矩阵初始化
        For i As Integer = 0 To result.Length - 1
            result(i) = numsIdx
        Next
        '判断是否整除
        If colNum = 0 Then
            Return result
        Else
            ' Floor of a floating division, so 5 and 2 give 2.
            Dim count As Integer = CInt(Math.Floor(rowNum / colNum)) '整除数
            Dim remain As Integer = rowNum Mod colNum '余数
            Dim row As Integer = 0, col As Integer = 0
            For i As Integer = 0 To TCGS + FTCGS - 1
                Dim rownum_ As Integer = count + 1
                ' Once remain longer runs have been used, the remaining runs are one bar shorter.
                If col >= remain Then rownum_ = count
                If row < rownum_ Then
                    result(i) = 0
                    row += 1
                Else
                    result(i) = 1
                    row = 0
                    col += 1
                End If
            Next
            If monIsT = False Then
                For i As Integer = 0 To result.Length - 1
                    If result(i) = 0 Then
                        result(i) = 1
                    Else
                        result(i) = 0
                    End If
                Next
            End If
            Return result
        End If
    End Function
    '计算纵筋锚入长
    Private Function CalcPolingNode(ByVal oXyz As CxXYZ, ByVal wzVert As CxXYZ, ByVal zj As Double, ByVal lb As String, ByVal roateAixs As CxXYZ, ByVal listTopCross As List(Of CalBase)) As CxNodeExpressClass
        ' Builds the anchor extension at the bar top from the anchor option in the element's node
        ' settings, and returns the offsets with their numeric and named expressions. d is the bar
        ' diameter in every formula here, and option four also adds bhc.
        Dim calcData As New JssMapData("d", zj, False)
        Dim express As String = "", expressName As String = ""
        Dim tempVec() As CxXYZ = Nothing
        Dim exOffsetData As New ExOffsetData

        Dim rebarNode As String = pCEle.GetNodeSetValueByName("ZJMRJC")
        Select Case rebarNode
            ' Option one gives a straight anchor upward, added only when its value is positive.
            Case "节点一"

                Dim zjmrzdjd1 As String = pCEle.GetNodeSetValueByName("ZJMRJC_JD1_[SRCD]")
                Dim anchorLen As JssResult = CalcFormulaValue(zjmrzdjd1, calcData, zj, lb, pCEle.Tqd, pCEle.Kzdj, pCEle.JTBFL)
                If anchorLen.Value > 0 Then
                    exOffsetData.Add(anchorLen.Value, CxXYZ.BasisZ)
                    expressName = "锚入长度"
                    express = anchorLen.Express
                End If
            ' Option two gives an upward anchor plus a bend along the outward direction; either
            ' part is dropped when its value is not positive.
            Case "节点二"
                Dim pts As New List(Of CxXYZ)

                Dim zjmrzdjd2L1 As String = pCEle.GetNodeSetValueByName("ZJMRJC_JD2_[ZJCD]")
                Dim anchorLen As JssResult = CalcFormulaValue(zjmrzdjd2L1, calcData, zj, lb, pCEle.Tqd, pCEle.Kzdj, pCEle.JTBFL)
                Dim bottomPt As CxXYZ = oXyz
                If anchorLen.Value > 0 Then
                    exOffsetData.Add(anchorLen.Value, CxXYZ.BasisZ)
                    expressName = "锚入长度"
                    express = anchorLen.Express
                End If

                Dim zjmrzdjd2L2 As String = pCEle.GetNodeSetValueByName("ZJMRJC_JD2_[WZCD]")
                Dim zzcd As JssResult = CalcFormulaValue(zjmrzdjd2L2, calcData)
                If zzcd.Value > 0 Then
                    exOffsetData.Add(zzcd.Value, wzVert)
                    expressName &= "+弯折长度"
                    express &= "+" & zzcd.Express
                End If
            ' Option three gives an anchor leaning outward. A point max(4d, anchor) out along the
            ' radial direction is rotated by a fixed angle about the given axis around the bar
            ' top, and only the resulting direction is used with the anchor length.
            Case "节点三"
                Dim zjmrzdjd3 As String = pCEle.GetNodeSetValueByName("ZJMRJC_JD3_[SCCD]")
                Dim anchorLen As JssResult = CalcFormulaValue(zjmrzdjd3, calcData, zj, lb, pCEle.Tqd, pCEle.Kzdj, pCEle.JTBFL)
                If anchorLen.Value > 0 Then
                    Dim abs As Double = Math.Max(4 * zj, anchorLen.Value)
                    Dim viewPt As CxXYZ = oXyz.GetExtendXyz(wzVert, abs)
                    Dim tran As CxTransform = CxTransform.RotateTranform(roateAixs, oXyz, 75.08)
                    viewPt = tran.TransformPt(viewPt)
                    Dim retVec As CxXYZ = (viewPt - oXyz).Normalize()
                    exOffsetData.Add(anchorLen.Value, retVec)
                    expressName = "锚入长度"
                    express = anchorLen.Express
                End If
            ' Option four makes the anchor the height of the first crossing raft less the formula
            ' value. Example: raft 1500 and formula 100 give 1400 upward. With no raft, or a
            ' result of 0 or less, Nothing is returned.
            Case "节点四"
                calcData.Add("bhc", pCEle.ZjBhc)

                Dim zjmrzdjd4 As String = pCEle.GetNodeSetValueByName("ZJMRJC_JD4_[SCCD]")
                Dim oldAnchorLen As JssResult = CalcFormulaValue(zjmrzdjd4, calcData, zj, lb, pCEle.Tqd, pCEle.Kzdj, pCEle.JTBFL)
                '节点四减去的长度为 桩顶保底截面顶高度
                Dim downHeight As Double = 0
                If listTopCross IsNot Nothing AndAlso listTopCross.Count > 0 Then
                    downHeight = listTopCross(0).Height
                End If
                Dim newAnchorLen As Double = downHeight - oldAnchorLen.Value
                If newAnchorLen <= 0 Then
                    Return Nothing
                End If

                exOffsetData.Add(downHeight - oldAnchorLen.Value, CxXYZ.BasisZ)
                expressName = "锚入长度"
                express = downHeight & "-" & oldAnchorLen.Express
        End Select
        ' Strips the leading + left when option two has a bend but no anchor. An option outside
        ' the four gives empty offsets and empty expressions.
        express = express.TrimStart("+"c)
        expressName = expressName.TrimStart("+"c)
        Return New CxNodeExpressClass(exOffsetData, express, expressName)
    End Function


    '创建加劲箍筋
    Private Sub CreateStiffenHoopRebar(ByRef zjArr() As Double)
        ' Needs the two-entry array from the earlier steps; zjArr(1) holds the largest
        ' longitudinal diameter.
        If zjArr Is Nothing OrElse zjArr.Length = 1 Then Exit Sub
        Dim gjxx As String = pCEle.GetProItemValueByName("JJGJ")
        If String.IsNullOrWhiteSpace(gjxx) = True Then Exit Sub
        Dim topObj As GraphicsBlock = pCEle.TopObj
        Dim bhc As Integer = pCEle.Bhc
        Dim zjBhc As Integer = pCEle.ZjBhc
        Dim downHeight As Double = pCEle.AbsoluteDownHeight
        Dim pileTopHeight As Double = pCEle.PileTopHeight
        Dim tcgjc As Double = pCEle.TCGJC
        Dim bottomBhc As Double = 0
        ' The same full-height bottom cover rule as the spiral applies here.
        If tcgjc = pCEle.Height Then bottomBhc = zjBhc
        ' Start distance setting as a formula. AnalyzeRebarInfo replaces it with the computed
        ' value, so from that point len holds a number as text.
        Dim len As String = pCEle.GetCalcSetValueByName("桩基_JJGJQBJL")
        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainClass As RemainGjClass = Nothing
        Dim jmSpace As Double = 0
        ' Fails when the text is blank or unparsable, or when the cage leaves no room after both
        ' start distances and the bottom cover.
        If AnalyzeRebarInfo(zjBhc, gjxx,
                        tcgjc, bottomBhc,
                        len, reinInfo, jmSpace, remainClass) = False Then Exit Sub
        If reinInfo.gs <= 0 Then Exit Sub
        Dim lb As String = reinInfo.lb
        Dim zj As Double = reinInfo.zj
        Dim num As Integer = reinInfo.gs
        Dim jmHJ As String = ""
        ' Only style 1, which derives the count from the spacing, gets a count formula; for other
        ' styles jmHJ stays empty.
        If reinInfo.style = 1 Then
            If bottomBhc > 0 Then
                jmHJ = "(" & tcgjc & "-2*" & len & "-" & bottomBhc & ")/" & reinInfo.JM
            Else
                jmHJ = "(" & tcgjc & "-2*" & len & ")/" & reinInfo.JM
            End If
            jmHJ = SetNumericalCalculationFormula(calcAccuracy, jmHJ)
        End If
        ' Elevation of the first hoop: the cage bottom plus the start distance.
        Dim firstLen As Double = pileTopHeight - tcgjc + len
        Dim layoutLen As Double = 0
        ' Sum of the spiral diameter and the largest longitudinal diameter, used as the inset for
        ' the circular hoop radius.
        For Each lay In zjArr
            layoutLen += lay
        Next
        Dim basePt As PointDouble = ComponentMath.GetOriginPtByMbr(topObj.DblMbr)
        Dim gjRoundR As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) * 2)
        Dim gjxs As String = pCEle.GetCalcSetValueByName("桩基_JJGJXS"),
            gjwg As String = pCEle.GetCalcSetValueByName("桩基_JJGJWG").Replace("°", "")
        Dim gjType As CxRebarStyle = CxRebarStyle.StirrupTie, zmType As String = ""
        ' The hook angle setting loses its degree sign and becomes a hook type name unless it
        ' reads none.
        If gjwg <> "无" Then
            zmType = "镫筋/箍筋-" & gjwg
        End If
        For i As Integer = 0 To num - 1
            ' Offset of hoop i from the first one, derived from the spacing and the leftover
            ' spread recorded in remainClass.
            Dim sumLen As Double = RemainGjClass.CalcLayoutMoveLen(i, num, 0, jmSpace, remainClass)
            Dim staggerLen As Double = firstLen + sumLen '此根箍筋的位置
            ' Every hoop is raised by the bottom cover.
            staggerLen += bottomBhc
            Dim curves As New List(Of CxCurve)
            Dim basePlane As New CxXYZ(0, 0, 1)
            Dim rotateAngle As Double = 0, topLevelVerNumExp As String = "", bottomLevelVerNumExp As String = ""
            Dim topLevelVerNum As Integer = 0
            If gjxs = "圆形加劲箍" Then
                ' Circular hoop radius: box radius less the spiral and longitudinal diameters, the
                ' cover and half the hoop diameter, rounded.
                Dim r As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) - layoutLen - bhc - zj / 2)
                Dim adjustLenE As String = pCEle.GetCalcSetValueByName("桩基_JJGJDJCD")
                Dim adjustLen As JssResult = CalcFormulaValue(adjustLenE, New JssMapData("d", zj, False))
                '圆弧调整值
                Dim adjustLenVal As Double = adjustLen.Value
                'X轴夹角
                Dim x_ As Double = adjustLenVal / (2 * Math.PI * r) * 360
                ' The lap length becomes an angle on this circle; whole laps go into circle, and
                ' the remainder y_ is split so that each free end gets z_. Example: r 330 and a
                ' lap of 420 give a circumference of about 2073.5, x_ of about 72.9°, circle 0 and
                ' z_ of about 36.5°.
                Dim circle As Integer = Math.Floor(x_ / 360)
                'Y轴夹角
                Dim y_ As Double = x_ Mod 360
                'Z轴夹角
                Dim z_ As Double = y_ / 2
                ' A lap that is zero or a whole number of laps gives z_ = 0, and the ends are then
                ' placed 2.5° on either side of 0°.
                If z_ <= 0 Then z_ = 2.5
                '上圆弧小圆周点
                Dim outSmallPt As PointDouble = ComponentMath.GetExtendPt(basePt, 360 - z_, r)
                '上圆弧大圆周点
                Dim outBigPt As PointDouble = ComponentMath.GetExtendPt(basePt, z_, r)
                '上圆弧中间点
                Dim outMiddlePt As PointDouble = ComponentMath.GetExtendPt(basePt, 180, r)

                Dim outSmallPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outSmallPt, staggerLen)
                Dim outBigPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outBigPt, staggerLen)
                Dim outMiddlePt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outMiddlePt, staggerLen)

                Dim outTPt As PointDouble = ComponentMath.GetExtendPt(basePt, 90, r)
                Dim outBPt As PointDouble = ComponentMath.GetExtendPt(basePt, 270, r)
                Dim outMPt As PointDouble = ComponentMath.GetExtendPt(basePt, 0, r)

                Dim outTPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outTPt, staggerLen)
                Dim outBPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outBPt, staggerLen)
                Dim outMPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outMPt, staggerLen)

                '加劲箍钢筋 圆弧往上半段
                curves.Add(New CxArc(outSmallPt3D, outMiddlePt3D, outTPt3D))
                ' The arc chain starts at the end at 360-z_ and finishes at the end at z_, and
                ' each whole lap adds two half-turn arcs. The two ends therefore overlap by 2*z_
                ' across 0°.
                For outIdx As Integer = 0 To circle - 1
                    curves.Add(New CxArc(outMiddlePt3D, outMPt3D, outBPt3D))
                    curves.Add(New CxArc(outMPt3D, outMiddlePt3D, outTPt3D))
                Next
                '加劲箍钢筋 圆弧往上半段
                curves.Add(New CxArc(outMiddlePt3D, outBigPt3D, outBPt3D))
                ' Numeric form of the next line's named formula: the circumference for the pile
                ' diameter less twice the cover and twice the longitudinal diameter, plus the lap.
                topLevelVerNumExp = "Pi*(" & gjRoundR & "-2*" & zjBhc & "-2*" & zjArr(1) & ")+" & adjustLen.Express
                bottomLevelVerNumExp = "Pi*(桩直径-2*保护层-2*桩纵筋直径)+加劲箍搭接长度"
                ' Passed as ThId for circular hoops only; triangular hoops keep 0.
                topLevelVerNum = 511
            ElseIf gjxs = "三角形加劲箍" Then
                ' Triangular hoop: vertices at 0°, 120° and 240° on a radius inset by the cover,
                ' the largest longitudinal diameter and half the hoop diameter.
                Dim r As Double = Math.Round(ComponentMath.GetRadiusByMbr(topObj.DblMbr) - bhc - zjArr(1) - zj / 2)
                Dim outTPt As PointDouble = ComponentMath.GetExtendPt(basePt, 0, r)
                Dim outBPt As PointDouble = ComponentMath.GetExtendPt(basePt, 120, r)
                Dim outMPt As PointDouble = ComponentMath.GetExtendPt(basePt, 240, r)

                Dim outTPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outTPt, staggerLen)
                Dim outBPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outBPt, staggerLen)
                Dim outMPt3D As CxXYZ = TransformCx2DAnd3D.PointDoubleToCxXYZ(outMPt, staggerLen)

                ' The first vertex is repeated so that the three lines close the triangle.
                Dim points() As CxXYZ = {outTPt3D, outBPt3D, outMPt3D, outTPt3D}
                points = AdjustCxXyzSkinLength(points, zj, lb, 1)

                '加劲箍钢筋
                curves.Add(New CxLine(points(0), points(1)))
                curves.Add(New CxLine(points(1), points(2)))
                curves.Add(New CxLine(points(2), points(3)))

                ' The side of an equilateral triangle in a circle of diameter D' is D'*sin60, so
                ' the length is three sides. Example: D' 700 gives sides of about 606.2 and about
                ' 1818.7 in all.
                bottomLevelVerNumExp = "【(桩直径-2*保护层-2*桩纵筋直径)*sin(60)】*3"
                topLevelVerNumExp = "【(" & gjRoundR & "-2*" & zjBhc & "-2*" & zjArr(1) & ")*sin(60)】*3"
            Else
                Exit For
            End If
            '加劲箍钢筋
            Dim rebarName As String = "加劲箍"
            ' Each hoop becomes its own bar record, with hooks on both ends named by zmType.
            Dim rebarData As New CxRebarDataClass(gjType, curves, basePlane, 1, 0, True, zmType, zmType, CxHookOrient.Left, CxHookOrient.Left)
            rebarData.ThId = topLevelVerNum
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, rebarName, rebarName, gjxx, zj, lb, ClassName, reinInfo.djType, topLevelVerNumExp, bottomLevelVerNumExp, jmHJ, 0, 0, 0)
        Next
    End Sub

    Private Sub ManualHollowingPile(ByVal obj As GraphicsBlock)
        ' Pile diameter, taken as twice the box radius and rounded; the helpers below receive it
        ' as jmR.
        Dim R As Double = Math.Round(ComponentMath.GetRadiusByMbr(obj.DblMbr) * 2)
        '护壁箍筋
        Dim HBBHC As Integer = pCEle.GetCalcSetValueByName("桩基_HBBHCHD")
        Dim HBJG As String = pCEle.GetProItemValueByName("HBJG")
        Dim HBHY As String = pCEle.GetProItemValueByName("HBHY")
        Dim HBHE As String = pCEle.GetProItemValueByName("HBHE")
        Dim HBDSL As Integer = pCEle.GetProItemValueByName("HBDSL")
        ' The wall thickness read here (HBHE) and the wall cover are passed on to the collar step
        ' as well.
        SetHBGJ(R, HBBHC, HBJG, HBHY, HBHE, HBDSL)
        '扩大头封闭钢筋
        Dim KKD As Double = pCEle.GetProItemValueByName("KKD")
        Dim KDTSDY As Double = pCEle.GetProItemValueByName("KDTSDY")
        Dim KDTSDE As Double = pCEle.GetProItemValueByName("KDTSDE")
        SetKDTFBGJ(R, KKD, KDTSDY, KDTSDE)
        SetKDTDBGJW(R, KKD, KDTSDY, KDTSDE)
        '护筒钢筋
        Dim HTGD As Double = pCEle.GetProItemValueByName("HTGD")
        Dim HTHD As Double = pCEle.GetProItemValueByName("HTHD")
        Dim HTFBK As Double = pCEle.GetProItemValueByName("HTFBK")
        SetHTGJ(R, HTGD, HTHD, HTFBK, HBHE, HBBHC)
    End Sub

    ''' <summary>
    ''' Adds the wall's vertical bars and ring bars as counts with length formulas and no geometry.
    ''' The segment count HBDSL multiplies both counts.
    ''' </summary>
    Private Sub SetHBGJ(ByVal jmR As Double, ByVal HBBHC As Integer, ByVal HBJG As String, ByVal HBHY As String, ByVal HBHE As String, ByVal HBDSL As Integer)
        Dim gjnum As Integer = 0, gjculong As String = ""
        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim jmj As Double = 0 '护壁纵筋直径
        '护壁纵筋计算
        Dim hbzjxx As String = pCEle.GetProItemValueByName("HBZJ") '护壁纵筋信息
        reinInfo = AnalyRebarInfo(hbzjxx)
        ' Without vertical bars jmj stays 0, so the ring length below deducts no vertical bar
        ' diameter.
        If reinInfo IsNot Nothing Then
            Dim lb As String = reinInfo.lb
            Dim zj As Double = reinInfo.zj
            Dim jmjxjl As Double = 0 '护壁纵筋加密区间距
            jmj = zj
            Dim zjjqd As String = pCEle.GetProItemValueByName("HBZJCRCD") '纵筋插入长度
            ' Style 1 counts bars around the wall's cover circle, diameter D + 2*(both
            ' thicknesses) - 2*cover, divided by the spacing and rounded by calcAccuracy, per
            ' segment. Example: D 800, thicknesses 100 and 50 and cover 25 give 1050, about 3298.7
            ' around, or 16.49 at 200 spacing before rounding.
            If reinInfo.style = 1 Then
                jmjxjl = reinInfo.JM
                gjnum = SetNumericalValueByPrecision(calcAccuracy, 3.1415926535897931 * (jmR + 2 * (CDbl(HBHY) + CDbl(HBHE)) - 2 * HBBHC) / jmjxjl) * HBDSL
                gjculong = "3.14*(" & jmR & "+2*(" & HBHY & "+" & HBHE & ")-2*" & HBBHC & ")/" & jmjxjl
                gjculong = SetNumericalCalculationFormula("向上取整+1", gjculong)
                gjculong = "【" & gjculong & "】*" & HBDSL
            Else
                gjnum = reinInfo.gs * HBDSL
                gjculong = reinInfo.gs & "*" & HBDSL
            End If
            ' Bar length is one wall segment height plus the insertion into the next segment.
            Dim pubhArr1 As String = "护壁节高+护壁纵筋插入长度"
            Dim pubhArr2 As String = HBJG & "+" & zjjqd
            Dim gjType As Integer = 1
            Dim zmType As Boolean = False
            ' Hooked grades switch the shape code from 1 to 2 and turn on the 180° hooks.
            If BoolIsAddHook(lb, True) Then
                zmType = True
                gjType = 2
            End If
            Dim gjName As String = "护壁纵筋"
            Dim rebarData As New CxRebarDataClass(gjnum, gjType, zmType, "直筋-180", "直筋-180")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, hbzjxx, zj, lb, ClassName, reinInfo.djType, pubhArr2, pubhArr1, gjculong, 0, 0, 0)

        End If
        '护壁环筋计算
        Dim hbhjxx As String = pCEle.GetProItemValueByName("HBHJ") '护壁环筋信息
        reinInfo = AnalyRebarInfo(hbhjxx)
        If reinInfo IsNot Nothing Then
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            Dim hbhjdjjtcd As String = pCEle.GetCalcSetValueByName("桩基_HBHJDJJTCD")
            ' Rings per segment are the segment height less cover at both ends, over the spacing,
            ' rounded by calcAccuracy and multiplied by the segment count.
            gjnum = SetNumericalValueByPrecision(calcAccuracy, (HBJG - 2 * HBBHC) / jmjxjl) * HBDSL
            gjculong = "(" & HBJG & " - 2 * " & HBBHC & ") / " & jmjxjl
            gjculong = SetNumericalCalculationFormula("向上取整+1", gjculong)
            gjculong = "【" & gjculong & "】*" & HBDSL
            Dim pubhArr1 As String = "Pi*(桩直径+2*(护壁厚一+护壁厚二)-2*护壁保护层-2*护壁纵筋直径-护壁箍筋直径)+护壁环筋搭接长度"
            ' Ring length is the circumference inside the wall cover, less two vertical bar
            ' diameters and one ring diameter, plus the wall ring lap setting.
            Dim pubhArr2 As String = "Pi*(" & jmR & "+2*(" & HBHY & "+" & HBHE & ")-2*" & HBBHC & "-2*" & jmj & "-" & zj & ")+" & hbhjdjjtcd
            Dim gjName As String = "护壁环筋"
            Dim rebardata As New CxRebarDataClass(gjnum, 511, True, "镫筋/箍筋-135", "镫筋/箍筋-135")
            CalcCxRebar(pCEle, rebardata, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, hbhjxx, zj, lb, ClassName, reinInfo.djType, pubhArr2, pubhArr1, gjculong, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Enlarged-head bars: vertical edge bars around the widened circle, and horizontal closing
    ''' rings over the first head depth, both as counts and length formulas.
    ''' </summary>
    Private Sub SetKDTFBGJ(ByVal jmR As Double, ByVal KKD As Double, ByVal KDTSDY As Double, ByVal KDTSDE As Double)
        Dim gjnum As Integer = 0, gjculong As String = ""
        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim SDCD As Double = pCEle.ZjBhc
        Dim sxfbjxx As String = pCEle.GetProItemValueByName("SXFBJ") '扩大头竖向封边筋信息
        reinInfo = AnalyRebarInfo(sxfbjxx)
        If reinInfo IsNot Nothing Then
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim gs As Integer
            Dim jmjxjl As Double = reinInfo.JM
            Dim sxfbjdjjtcd As String = pCEle.GetCalcSetValueByName("桩基_KDTSXFBJDJCD")
            Dim sxfbjbzhcd As String = pCEle.GetCalcSetValueByName("桩基_KDTSXFBJWZCD")
            ' Edge bar length is the lap, the sloped face sqrt(h1^2 + widening^2), the second
            ' depth and the bend. Example: h1 600 and widening 800 give a sloped face of 1000.
            Dim pubArr1 As String = "搭接长度+Sqrt(扩大头深度h1^2+扩孔宽^2)+扩大头深度h2+竖向封边筋弯折长度"
            Dim pubArr2 As String = sxfbjdjjtcd & "+Sqrt(" & KDTSDY & "^2+" & KKD & "^2)+" & KDTSDE & "+" & sxfbjbzhcd
            ' Count is the circumference at D + 2*widening over the spacing, rounded up.
            gs = Math.Ceiling(3.1415926535897931 * (jmR + 2 * KKD) / jmjxjl)
            gjculong = "Ceil(3.14*(" & jmR & "+2*" & KKD & ")/" & jmjxjl & ")"
            Dim gjType As Integer = 174
            Dim zmType As Boolean = False
            If BoolIsAddHook(lb, True) Then
                zmType = True
                gjType = 173
            End If
            Dim gjName As String = "扩大头竖向封边筋"
            Dim rebarData As New CxRebarDataClass(gs, gjType, zmType, "直筋-180", "直筋-180")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, sxfbjxx, zj, lb, ClassName, reinInfo.djType, pubArr2, pubArr1, gjculong, 0, 0, 0)
        End If
        Dim spHjxx As String = pCEle.GetProItemValueByName("SPFKHJ") '扩大头水平环筋信息
        reinInfo = AnalyRebarInfo(spHjxx)
        If reinInfo IsNot Nothing Then
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            Dim gs As Integer
            Dim hbhjdjjtcd As String = pCEle.GetCalcSetValueByName("桩基_HBHJDJJTCD")
            ' Ring length averages the circles at the widened and plain diameters, each inside the
            ' cover, then adds the wall ring lap setting.
            Dim pubArr1 As String = "Pi*【(桩直径+2*扩孔宽-2*保护层)+(桩直径-2*保护层)】/2+搭接长度"
            Dim pubArr2 As String = "Pi*【(" & jmR & "+2*" & KKD & "-2*" & SDCD & ")+(" & jmR & "-2*" & SDCD & ")】/2+" & hbhjdjjtcd
            ' One ring per spacing over the first head depth, rounded up.
            gs = Math.Ceiling(KDTSDY / jmjxjl)
            gjculong = "Ceil(" & KDTSDY & "/" & jmjxjl & ")"
            Dim gjName As String = "扩大头水平封口环筋"
            Dim rebarData As New CxRebarDataClass(gs, 511, True, "镫筋/箍筋-135", "镫筋/箍筋-135")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, spHjxx, zj, lb, ClassName, reinInfo.djType, pubArr2, pubArr1, gjculong, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Bottom mesh of the enlarged head in two directions. Each bar is a quarter of a
    ''' circumference, with two bends added when the mesh setting is yes.
    ''' </summary>
    Private Sub SetKDTDBGJW(jmR As Double, KKD As Double, KDTSDY As Double, KDTSDE As Double)
        Dim gjnum As Integer = 0, gjculong As String = ""
        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim SDCD As Double = pCEle.ZjBhc '首道距离
        Dim gjwsfdwz As String = pCEle.GetCalcSetValueByName("桩基_GJWSFDWZ") '钢筋网是否到位置
        Dim hxgjwxx As String = pCEle.GetProItemValueByName("HXGJW") '横向钢筋网信息
        reinInfo = AnalyRebarInfo(hxgjwxx)
        If reinInfo IsNot Nothing Then
            Dim zj = reinInfo.zj
            Dim lb = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            Dim pubArr1 As String = "Pi*(桩直径+2*扩孔宽-2*保护层)/4"
            Dim pubArr2 As String = "Pi*(" & jmR & "+2*" & KKD & "-2*" & SDCD & ")/4"
            Dim gjType As Integer = 1, zmType As Boolean
            ' Bent ends switch the shape code from 1 to 13, and a hooked grade then moves 1 to 2
            ' or 13 to 14.
            If gjwsfdwz.Equals("是") Then
                Dim bzhcd As String = pCEle.GetCalcSetValueByName("桩基_KDTDBGJWWZCD")
                pubArr1 &= "+2*弯折长度"
                pubArr2 &= "+2*" & bzhcd
                gjType = 13
            End If
            ' Count is twice the widened diameter less cover, over the spacing, rounded up.
            ' Example: D 800, widening 800, cover 50 and spacing 200 give 2300/200 = 11.5, rounded
            ' up to 12, so 24 bars.
            gjnum = CInt(2 * Math.Ceiling((jmR + 2 * KKD - 2 * SDCD) / jmjxjl))
            gjculong = "2*Ceil【(" & jmR & "+2*" & KKD & "-2*" & SDCD & ")/" & jmjxjl & "】"
            zmType = False
            If BoolIsAddHook(lb, True) Then
                zmType = True
                If gjType = 1 Then
                    gjType = 2
                Else
                    gjType = 14
                End If
            End If
            Dim gjName As String = "扩大头底部横向钢筋网"
            Dim rebarData As New CxRebarDataClass(gjnum, gjType, zmType, "直筋-180", "直筋-180")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, hxgjwxx, zj, lb, ClassName, reinInfo.djType, pubArr2, pubArr1, gjculong, 0, 0, 0)
        End If
        '纵向钢筋网
        Dim zxgjwxx As String = pCEle.GetProItemValueByName("ZXGJW")
        reinInfo = AnalyRebarInfo(zxgjwxx)
        If reinInfo IsNot Nothing Then
            Dim zj = reinInfo.zj
            Dim lb = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            Dim pubArr1 As String = "Pi(桩直径-2*保护层)/4"
            Dim pubArr2 As String = "Pi*(" & jmR & "-2*" & SDCD & ")/4"
            Dim gjType As Integer = 1, zmType As Boolean
            If gjwsfdwz.Equals("是") Then
                Dim bzhcd As String = pCEle.GetCalcSetValueByName("桩基_KDTDBGJWWZCD")
                pubArr1 &= "+2*弯折长度"
                pubArr2 &= "+2*" & bzhcd
                gjType = 13
            End If
            ' The other direction spans only the plain pile diameter, and its count deducts no
            ' cover.
            gjnum = 2 * CInt(Math.Ceiling(jmR / jmjxjl))
            gjculong = "2*Ceil(" & jmR & "/" & jmjxjl & ")"
            zmType = False
            If BoolIsAddHook(lb, True) Then
                zmType = True
                If gjType = 1 Then
                    gjType = 2
                Else
                    gjType = 14
                End If
            End If
            Dim gjName As String = "扩大头底部纵向钢筋网"
            Dim rebarData As New CxRebarDataClass(gjnum, gjType, zmType, "直筋-180", "直筋-180")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, zxgjwxx, zj, lb, ClassName, reinInfo.djType, pubArr2, pubArr1, gjculong, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Collar at the hole top: rings over the collar height plus its flange width, and vertical
    ''' bars around the collar's cover circle.
    ''' </summary>
    Private Sub SetHTGJ(ByVal jmR As Double, ByVal HTGD As Double, ByVal HTHD As Double, ByVal HTFBK As Double, ByVal HBHE As Double, ByVal HBBHC As Double)
        Dim gjnum As Integer = 0, gjculong As String = ""
        Dim reinInfo As ReinInfoAnalyClass = Nothing
        '护筒箍筋计算
        Dim htgjxx As String = pCEle.GetProItemValueByName("HTHJ") '护筒环筋信息
        reinInfo = AnalyRebarInfo(htgjxx)
        If reinInfo IsNot Nothing Then
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            Dim hbhjdjjtcd As String = pCEle.GetCalcSetValueByName("桩基_HBHJDJJTCD")
            ' Ring count is (collar height + flange width)/spacing, rounded up.
            gjnum = Math.Ceiling((HTGD + HTFBK) / jmjxjl)
            gjculong = "Ceil((" & HTGD & "+" & HTFBK & ")/" & jmjxjl & ")"
            Dim pubArr1 As String = "Pi*(桩直径+护筒厚+2*护壁厚二-2*护壁保护层)+搭接长"
            Dim pubArr2 As String = "Pi*(" & jmR & "+" & HTHD & "+2*" & HBHE & "-2*" & HBBHC & ")+" & hbhjdjjtcd
            Dim gjName As String = "孔顶护筒箍筋"
            Dim rebarData As New CxRebarDataClass(gjnum, 511, True, "镫筋/箍筋-135", "镫筋/箍筋-135")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, htgjxx, zj, lb, ClassName, reinInfo.djType, pubArr2, pubArr1, gjculong, 0, 0, 0)
        End If
        '护筒钢筋计算
        Dim htzjxx As String = pCEle.GetProItemValueByName("HTZJ") '护筒钢筋信息
        reinInfo = AnalyRebarInfo(htzjxx)
        If reinInfo IsNot Nothing Then
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim jmjxjl As Double = reinInfo.JM
            ' Vertical bar count is the circumference at D + collar thickness + 2*second wall
            ' thickness - 2*cover, over the spacing, rounded up.
            gjnum = Math.Ceiling(3.1415926535897931 * (jmR + HTHD + 2 * HBHE - 2 * HBBHC) / jmjxjl)
            gjculong = "Ceil(3.14*(" & jmR & "+" & HTHD & "+2*" & HBHE & "-2*" & HBBHC & ")/" & jmjxjl & ")"
            Dim hbzjcrcd As String = pCEle.GetProItemValueByName("HBZJCRCD")
            Dim pubArr1 As Double = HTGD - HBBHC + HTFBK + 2 * HTHD - 2 * HBBHC + hbzjcrcd
            Dim pubArr2 As String = "(护筒高-护壁保护层)+(护筒翻边宽+2*护筒厚-2*护壁保护层)+插入下层的长度"
            ' Length is the collar height less cover, then the flange width plus twice the
            ' thickness less twice the cover, then the wall bar insertion length.
            Dim pubArr21 As String = "(" & HTGD & "-" & HBBHC & ")+(" & HTFBK & "+2*" & HTHD & "-2*" & HBBHC & ")+" & hbzjcrcd
            Dim gjType As Integer = 6, zmType As Boolean = False
            If BoolIsAddHook(lb, True) Then
                zmType = True
                gjType = 9
            End If
            Dim gjName As String = "孔顶护筒纵筋"
            Dim rebarData As New CxRebarDataClass(gjnum, gjType, zmType, "直筋-180", "直筋-180")
            CalcCxRebar(pCEle, rebarData, ClassName, pCEle.Id, pCEle.Name, gjName, gjName, htzjxx, zj, lb, ClassName, reinInfo.djType, pubArr21, pubArr2, gjculong, 0, 0, 0)
        End If
    End Sub

    '解析钢筋信息
    Private Function AnalyRebarInfo(ByVal gjxx As String) As ReinInfoAnalyClass
        ' Shared parser for every bar text in this class. Blank or unparsable text gives Nothing,
        ' which each caller treats as no bars. A parsed result gets its remaining values from the
        ' element under the foundation setting names.
        If String.IsNullOrWhiteSpace(gjxx) Then
            Return Nothing
        Else
            Dim reinInfo As ReinInfoAnalyClass = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)
            If reinInfo Is Nothing Then
                Return Nothing
            Else
                reinInfo.SetOtherValue(pCEle, "基础", "其余钢筋定尺")
                Return reinInfo
            End If
        End If
    End Function

    '解析箍筋信息并计算根数、间距
    Private Function AnalyzeRebarInfo(ByVal bhc As Integer, ByVal gjxx As String, ByVal len As Double, ByVal bottomBhc As Double, ByRef qbjl As String, ByRef reinInfo As ReinInfoAnalyClass, ByRef space As Double, ByRef remainGJ As RemainGjClass) As Boolean
        ' Parses a stirrup text and works out the count and spacing over the cage. qbjl enters as
        ' the start distance formula and leaves as its value; reinInfo and space are filled, and
        ' remainGJ records how the leftover length is spread.
        If String.IsNullOrWhiteSpace(gjxx) Then
            Return False
        Else
            reinInfo = AnalyRebarInfo(gjxx)
            If reinInfo Is Nothing Then Return False
            qbjl = CalcQbjl(qbjl, reinInfo.zj, bhc, reinInfo.JM, False)
            ' Room for hoops is the cage length less a start distance at each end and the bottom
            ' cover. Example: 10000 - 2*50 - 0 = 9900.
            Dim layoutLen As Double = len - 2 * CDbl(qbjl) - bottomBhc
            If layoutLen <= 0 Then
                Return False
            Else
                Select Case reinInfo.style
                    ' Style 1 derives the count from the room over JM, rounded by calcAccuracy.
                    ' Example: 9900/2000 = 4.95 before rounding.
                    Case 1
                        reinInfo.gs = SetNumericalValueByPrecision(calcAccuracy, layoutLen / reinInfo.JM)
                        space = reinInfo.JM
                    ' Style 2 keeps the given count and shares the room over count - 1 gaps,
                    ' rounded to two decimals; for example, 9900 over 4 bars gives 3300.
                    Case 2
                        reinInfo.JM = Math.Round(layoutLen / (reinInfo.gs - 1), 2)
                        space = reinInfo.JM
                End Select
                ' Built from the final room, spacing and count, and read later by
                ' CalcLayoutMoveLen for each hoop's offset.
                remainGJ = RemainGjClass.GetRemainClass(layoutLen, space, reinInfo.gs)
                Return True
            End If
        End If
    End Function

End Class
