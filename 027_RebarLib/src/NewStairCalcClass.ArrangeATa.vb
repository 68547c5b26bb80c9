' Lays out the longitudinal bars and related bars of an inclined stair run for the ATa and ATc
' layouts, with "16G101-2" as the default style. Each Arrange_16G method works out a start/end
' line for two bar layers and passes it to a layer routine. That routine parses the bar spec,
' spreads the bars across the run width and builds each bar's polyline with anchor nodes. It emits
' every bar through CalcNewRebar and returns, through fbjArr, the end pair that Set_Stair_Fbj uses
' for distribution bars. After the second layer, the current element's latest steel module serves
' as a template for extra bars. Lengths are kept in millimetres and divided by 304.8 to give
' Revit's internal feet; the cover tdbhc, tbHou, name and isHook are shared class state.
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports RebarEngine
Imports Func

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "设置梯段上下配筋"

    ''' <summary>
    ''' Lays out a bar layer that may anchor into both the lower and the upper girder. Bars
    ''' alternate between the parsed spec entries and are each offset across the run by their layout
    ''' distance. Each end gets a girder anchor node only where WhetherAnchorGirder accepts it, and
    ''' every bar is emitted on its own.
    ''' </summary>
    Private Sub Set_New_StairRun_SWSX_AT_TBSBZJ(gjxx As String, gjName As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, style As String, ByRef fbjArr() As XYZ)
        Dim remain As RemainGjClass = Nothing
        Dim length As Double = 0
        Dim nodeCount As Integer = 0
        Dim tdUpAnchorLen As String = GetTDUpQBJL()
        Dim reinInfoArr() As ReinInfoAnalyClass = Nothing
        ' Parses the spec against the run width with tdbhc as cover, asking for two entries. It
        ' fills reinInfoArr, the usable layout length and the remainder object. On False nothing
        ' is placed and fbjArr stays as the caller passed it.
        Dim isContinue As Boolean = AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, tdUpAnchorLen, reinInfoArr, length, remain, 2)
        If Not isContinue Then Exit Sub
        ' The bar count comes from the first parsed entry only, even though the bars alternate
        ' between entries.
        nodeCount = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, tdUpAnchorLen)
        ' Builds the width formula text, e.g. width 1200 gives "B=1200-JL-JL+<anchor>-2*<JM of
        ' entry 0>". It is evaluated once at calcAccuracy and shared by every bar of the layer.
        Dim JMValue As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, "B=" & stairRun.tdWidth & "-JL-JL+" & tdUpAnchorLen & "-2*" & reinInfoArr(0).JM)
        Dim upJMValue As String = "B=" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbHeight & "-GBHC-80"
        Dim h1RarHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim h2RarHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim xLen As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim kx As Double = xLen
        Dim kx1 As Double = xLen
        Dim fbjStartXyz As XYZ = startXyz
        Dim fbjEndXyz As XYZ = endXyz
        ' Bar k uses entry k Mod 2, so with nodeCount 5 the entries used are 0,1,0,1,0.
        For k As Integer = 0 To nodeCount - 1
            Dim jIndex As Integer = k Mod 2
            Dim info As ReinInfoAnalyClass = reinInfoArr(jIndex)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, info.lb)
            ' sLen is this bar's offset across the run in millimetres, derived from its index, the
            ' count, its diameter, the layout length and the remainder. The /304.8 below turns it
            ' into feet.
            Dim sLen As Double = RemainGjClass.CalcLayoutMoveLen(k, nodeCount, info.zj, length, remain)
            Dim r1Xyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, sLen / 304.8)
            Dim r2Xyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, sLen / 304.8)
            Dim upNodeCalc As NodeCalcClass = Nothing
            Dim downNodeCalc As NodeCalcClass = Nothing
            ' The lower girder is used only when its info can be fetched and WhetherAnchorGirder
            ' returns True for r1→r2 against the girder solid. Otherwise downNodeCalc stays
            ' Nothing and that end is left unanchored.
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim data As GirderInfoClass = IntersectEleDic(stairRun.DownGrider.Id.IntegerValue)
                Dim bl As Boolean = WhetherAnchorGirder(r1Xyz, r2Xyz, data.solid)
                If bl Then
                    downNodeCalc = Set_Node_AnchorLowerBeam_NoBend(r1Xyz, info, -para.lineVert, style, data, isAddHook, True)
                End If
            End If
            ' Mirror of the lower-girder check: the ends are passed as r2 then r1, and the node is
            ' built along +lineVert instead of -lineVert.
            If IsCanGetGirderInfo(stairRun.UpGrider) Then
                Dim data As GirderInfoClass = IntersectEleDic(stairRun.UpGrider.Id.IntegerValue)
                Dim bl As Boolean = WhetherAnchorGirder(r2Xyz, r1Xyz, data.solid)
                If bl Then
                    upNodeCalc = Set_Node_AnchorUpperBeam(r2Xyz, info, para.lineVert, style, data, isAddHook, True)
                End If
            End If
            Dim xyzList As New List(Of XYZ)
            xyzList.Add(r1Xyz)
            xyzList.Add(r2Xyz)
            ' Moving the last two points back by the same sLen along -moveVert maps this bar onto
            ' the base line, so its ends can be compared with startXyz and endXyz whatever the
            ' bar's offset.
            Dim expendPt As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 2), -para.moveVert, sLen / 304.8)
            Dim expendPt1 As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 1), -para.moveVert, sLen / 304.8)
            Dim diLen As Double = ThreeDCalcClass.CalcDistance(expendPt, endXyz)
            Dim diLen1 As Double = ThreeDCalcClass.CalcDistance(expendPt1, startXyz)
            ' kx keeps the smallest distance to endXyz seen so far, so fbjStartXyz ends as the
            ' back-projected start lying closest to endXyz. Because the test is strict, a tie
            ' keeps the earlier bar.
            If diLen < kx Then
                kx = diLen
                fbjStartXyz = expendPt
            End If
            '计算接头标注信息
            Dim jsjStr As String = ""
            Dim ptStr As String = ""
            ' Fills the joint annotation strings from the polyline and whichever anchor nodes
            ' exist; a missing node is passed as Nothing.
            SetRebarJsJ(xyzList, jsjStr, ptStr, downNodeCalc, upNodeCalc)
            Dim gjFullName As String = name & gjName
            If diLen1 < kx1 Then
                kx1 = diLen1
                fbjEndXyz = expendPt1
            End If
            ' Each bar is emitted with count 1 and the shared JMValue. In this routine both hook
            ' sides stay Left.
            CalcNewRebar(info.gjxx, gjFullName, gjName, info.zj, info.lb, ClassName, ClassName, info.djType, xyzList, jsjStr, ptStr, info.barType, 1, JMValue, 0, Nothing, isAddHook, "?", "?", RebarStyle.Standard, h1RarHook, h2RarHook, False, Nothing, True)
        Next
        ' The end-side point comes first and the start-side point second. SetFbjArrOffset then
        ' moves the pair along -moveVert using the anchor setting.
        fbjArr = {fbjEndXyz, fbjStartXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, tdUpAnchorLen)
    End Sub

    ''' <summary>
    ''' Places ATa run bars in a fixed order: layer Ⅰ1 and its distribution bars Ⅰ3, then layer Ⅰ2
    ''' and its distribution bars Ⅰ4, then extra bars cloned from the Ⅰ2 module. paraCol keys are
    ''' read without a Contains check, so each must exist whenever its branch runs.
    ''' </summary>
    Private Sub Arrange_16G_Ata(stairRun As StairRunClass, calcPara As StairCalcParaClass, paraCol As Collection, Optional style As String = "16G101-2")
        Dim hDistance As Double
        Dim sp As XYZ = Nothing
        Dim ep As XYZ = Nothing
        '顶部上排筋
        hDistance = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        ' The first layer sits offsetHeight minus the cover divided by SinValue, e.g. offsetHeight
        ' 200, tdbhc 15 and SinValue 0.5 give 200-30 = 170 mm, about 0.558 ft. The last argument
        ' adds a length derived from tbHou.
        CalcStartAndEndXyz(hDistance, calcPara, sp, ep, CalcDiffLen(tbHou, calcPara))
        Dim fbjArr() As XYZ = Nothing
        Dim tdUpRebarInfo As String = paraCol("TDSWZJ").ToString
        Set_New_StairRun_ATa_TBXBZJ(tdUpRebarInfo, "Ⅰ1", style, sp, ep, stairRun, calcPara, fbjArr)
        ' fbjArr is still Nothing if the layer routine exited early, so distribution bars follow
        ' only a layer that was laid out.
        If fbjArr IsNot Nothing Then
            Dim tdUpFbj As String = paraCol("FBJSWZJ").ToString
            Set_Stair_Fbj(tdUpFbj, "Ⅰ3", sp, fbjArr(0), fbjArr(1), New Double() {tdbhc, tdbhc}, stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
        '顶部下排筋
        hDistance = tdbhc / calcPara.SinValue / 304.8
        ' The second layer is offset by the projected cover alone, 15/0.5 = 30 mm in the example
        ' above. sp and ep are overwritten, and fbjArr is reset so the check below reflects this
        ' layer only.
        CalcStartAndEndXyz(hDistance, calcPara, sp, ep, 0)
        fbjArr = Nothing
        Dim tdDownRebarInfo As String = paraCol("TDSBZJ").ToString
        Set_New_StairRun_ATa_TBSBZJ(tdDownRebarInfo, "Ⅰ2", style, sp, ep, stairRun, calcPara, fbjArr)
        ' Fetched right after the Ⅰ2 call and before its distribution bars are added, so the
        ' element's last module is the one Ⅰ2 produced, if any. The Th test below stops an earlier
        ' module from being used when Ⅰ2 placed nothing.
        Dim modTD As SteelModuleDb = PubModule.CalDoc.CalResultMgr.GetNewLastSteelModule(Me.curEle.Id.IntegerValue)
        If fbjArr IsNot Nothing Then
            Dim tdDownFbj As String = paraCol("FBJXBZJ").ToString
            Set_Stair_Fbj(tdDownFbj, "Ⅰ4", sp, fbjArr(0), fbjArr(1), New Double() {tdbhc, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        If modTD IsNot Nothing Then
            If modTD.Th.Contains("Ⅰ2") Then
                Dim TDFjzj As String = paraCol("TDFJZJ").ToString
                Dim TDSPjzj As String = paraCol("TDSPJZJ").ToString
                Set_StairRun_ATa_FJZJ(TDFjzj, TDSPjzj, modTD)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Variant for ATa that may add a sideways leg at the bottom. Where the run solid gives more
    ''' than twice the cover of space towards para.startXyz, the bar start is moved along the slope
    ''' to a level below the solid face found above it. A leg is then extended from there. Only the
    ''' upper end is anchored.
    ''' </summary>
    Private Sub Set_New_StairRun_ATa_TBSBZJ(gjxx As String, gjName As String, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, ByRef fbjArr() As XYZ)
        Dim remain As RemainGjClass = Nothing
        Dim length As Double = 0
        Dim nodeCount As Integer = 0
        Dim tdUpAnchorLen As String = GetTDUpQBJL()
        Dim reinInfoArr() As ReinInfoAnalyClass = Nothing
        Dim isContinue As Boolean = AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, tdUpAnchorLen, reinInfoArr, length, remain, 2)
        If Not isContinue Then Exit Sub
        nodeCount = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, tdUpAnchorLen)
        Dim JMValue As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, "B=" & stairRun.tdWidth & "-JL-JL+" & tdUpAnchorLen & "-2*" & reinInfoArr(0).JM)
        Dim upJMValue As String = "B=" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbHeight & "-GBHC-80"
        ' Plan direction of lineVert with Z dropped, used for the bottom leg.
        Dim normal2 As New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim h1RarHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim h2RarHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim xLen As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim kx As Double = xLen
        Dim kx1 As Double = xLen
        Dim fbjStartXyz As XYZ = startXyz
        Dim fbjEndXyz As XYZ = endXyz
        For k As Integer = 0 To nodeCount - 1
            ' Hook sides are reset for each bar, because a previous bar with a bottom leg switches
            ' them to Right.
            h1RarHook = RebarHookOrientation.Left
            h2RarHook = RebarHookOrientation.Left
            Dim jIndex As Integer = k Mod 2
            Dim info As ReinInfoAnalyClass = reinInfoArr(jIndex)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, info.lb)
            Dim sLen As Double = RemainGjClass.CalcLayoutMoveLen(k, nodeCount, info.zj, length, remain)
            Dim r1Xyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, sLen / 304.8)
            Dim r2Xyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, sLen / 304.8)
            Dim SpecialEndXyz As XYZ = Nothing
            ' Space measured by GetStairRunSPLen from startXyz towards the plan position of
            ' para.startXyz, taken at startXyz's height within the run solid.
            Dim downSpace As Double = GetStairRunSPLen(startXyz, New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z), stairRun.solid)
            ' A leg is considered only when this space exceeds twice the cover, e.g. more than 30
            ' mm with a 15 mm cover.
            If downSpace > 2 * tdbhc Then
                ' Probes 2 ft straight up from r1 for the nearest hit on the run solid. With no
                ' hit, r1 and the bar stay unchanged.
                Dim downStartXyz As XYZ = ThreeDCalcClass.GetExpendPt(r1Xyz, New XYZ(0, 0, 1), 2)
                Dim clsIntersect As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(Line.CreateBound(r1Xyz, downStartXyz), stairRun.solid)
                If Not ThreeDCalcClass.IsXYZDblNothing(clsIntersect) Then
                    ' The target level lies tbHou plus the cover below the hit, e.g. 150+15 = 165
                    ' mm, about 0.541 ft.
                    Dim WBTopZ As Double = clsIntersect.Z - (tbHou + tdbhc) / 304.8
                    ' Dividing the vertical gap by CosValue gives the move along lineVert, e.g. a
                    ' 0.2 ft gap with CosValue 0.8 moves r1 by 0.25 ft.
                    Dim bw As Double = (WBTopZ - r1Xyz.Z) / para.CosValue
                    r1Xyz = ThreeDCalcClass.GetExpendPt(r1Xyz, para.lineVert, bw)
                    ' Leg length in millimetres: downSpace plus bw·SinValue in mm, minus the
                    ' cover. For example, downSpace 300, bw 0.25 ft and SinValue 0.6 give
                    ' round(300+45.72-15) = 331.
                    Dim endLen As Double = Math.Round(downSpace + bw * para.SinValue * 304.8 - tdbhc)
                    ' The leg end lies endLen back along -normal2 from the moved r1 and becomes
                    ' the first polyline point.
                    SpecialEndXyz = ThreeDCalcClass.GetExpendPt(r1Xyz, -normal2, endLen / 304.8)
                End If
            End If
            ' Built from the possibly moved r1, with the last flag True;
            ' Set_New_StairRun_ATa_TBXBZJ passes False there.
            Dim upNodeCalc As NodeCalcClass = Set_ATaOrAtb_Node_AnchorUpperSteady(r2Xyz, r1Xyz, info, para, stairRun, style, isAddHook, True)
            Dim xyzList As New List(Of XYZ)
            ' With a bottom leg the polyline has three points and both hook sides switch to Right.
            If Not ThreeDCalcClass.IsXYZDblNothing(SpecialEndXyz) Then
                h1RarHook = RebarHookOrientation.Right
                h2RarHook = RebarHookOrientation.Right
                xyzList.Add(SpecialEndXyz)
            End If
            xyzList.Add(r1Xyz)
            xyzList.Add(r2Xyz)
            ' Count-2 and Count-1 are r1 and r2 whether or not the leg point was prepended, so the
            ' leg never affects the distribution range.
            Dim expendPt As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 2), -para.moveVert, sLen / 304.8)
            Dim expendPt1 As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 1), -para.moveVert, sLen / 304.8)
            Dim diLen As Double = ThreeDCalcClass.CalcDistance(expendPt, endXyz)
            Dim diLen1 As Double = ThreeDCalcClass.CalcDistance(expendPt1, startXyz)
            If diLen < kx Then
                kx = diLen
                fbjStartXyz = expendPt
            End If
            If diLen1 < kx1 Then
                kx1 = diLen1
                fbjEndXyz = expendPt1
            End If
            '   计算接头标注信息
            Dim jsjStr As String = ""
            Dim ptStr As String = ""
            SetRebarJsJ(xyzList, jsjStr, ptStr, Nothing, upNodeCalc)
            Dim gjFullName As String = name & gjName
            CalcNewRebar(info.gjxx, gjFullName, gjName, info.zj, info.lb, ClassName, ClassName, info.djType, xyzList, jsjStr, ptStr, info.barType, 1, JMValue, 0, Nothing, isAddHook, "?", "?", RebarStyle.Standard, h1RarHook, h2RarHook, False, Nothing, True)
        Next
        ' Same order as the other upper-anchor routine: the end-side point first, then the
        ' start-side point.
        fbjArr = {fbjEndXyz, fbjStartXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, tdUpAnchorLen)
    End Sub

    ''' <summary>
    ''' 配置ATa直跑下排筋，ATa的直排跑无弯曲
    ''' </summary>
    ''' <param name="gjxx">钢筋规格</param>
    ''' <param name="gjName">构件名称</param>
    ''' <param name="startXyz">起点</param>
    ''' <param name="endXyz">终点</param>
    ''' <param name="stairRun">楼梯梯段信息</param>
    ''' <param name="para">梯段钢筋计算参数</param>
    ''' <param name="fbjArr">底部箍筋布置范围</param>
    Private Sub Set_New_StairRun_ATa_TBXBZJ(gjxx As String, gjName As String, style As String, startXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, ByRef fbjArr() As XYZ)
        Dim remain As RemainGjClass = Nothing '计算剩余间距对象
        Dim length As Double = 0 '计算钢筋两端需要保护层的长度
        Dim nodeCount As Integer = 0 '计算钢筋根数
        ' Uses the bottom anchor setting, where the other two layer routines use GetTDUpQBJL.
        Dim tdDownAnchorLen As String = GetTDBottomQBJL()
        Dim reinInfoArr() As ReinInfoAnalyClass = Nothing
        Dim isContinue As Boolean = AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, tdDownAnchorLen, reinInfoArr, length, remain, 2)
        If Not isContinue Then Exit Sub
        nodeCount = reinInfoArr(0).gs
        SetTheStartOffset(startXyz, endXyz, para.moveVert, tdDownAnchorLen)

        Dim JMValue As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, "B=" & stairRun.tdWidth & "-JL-JL+" & tdDownAnchorLen & "-2*" & reinInfoArr(0).JM)
        Dim upJMValue As String = "B=" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbWidth & "-GBHC-80+" & stairRun.tbHeight & "-GBHC-80"
        Dim edgeNormal As New XYZ(para.lineVert.X, para.lineVert.Y, 0)

        Dim xLen As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim kx As Double = xLen
        Dim kx1 As Double = xLen
        Dim fbjStartXyz As XYZ = startXyz
        Dim fbjEndXyz As XYZ = endXyz
        Dim h1RarHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim h2RarHook As RebarHookOrientation = RebarHookOrientation.Left
        For k As Integer = 0 To nodeCount - 1
            h1RarHook = RebarHookOrientation.Left
            h2RarHook = RebarHookOrientation.Left
            '本根钢筋的参数
            Dim jIndex As Integer = k Mod 2
            Dim info As ReinInfoAnalyClass = reinInfoArr(jIndex)
            Dim isAddHook As Boolean = CheckIsAddHook(isHook, info.lb)

            '计算钢筋节点 ，未加入弯钩
            Dim sLen As Double = RemainGjClass.CalcLayoutMoveLen(k, nodeCount, info.zj, length, remain)
            Dim r1Xyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, sLen / 304.8)
            Dim r2Xyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, sLen / 304.8)
            '特殊顶端节点
            Dim SpecialEndXyz As XYZ = Nothing
            '延板尺寸
            Dim downSpace As Double = GetStairRunSPLen(startXyz, New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z), stairRun.solid)
            ' AndAlso binds tighter than OrElse, so a leg of downSpace minus cover is added when
            ' it exceeds 3 bar diameters without a hook or 4.5 with one. With a 12 mm bar and 15
            ' mm cover, downSpace must exceed 51 or 69 mm. The leg runs from r1 as is, with no
            ' move along the slope.
            If Not isAddHook AndAlso downSpace - tdbhc > 3 * info.zj OrElse isAddHook AndAlso downSpace - tdbhc > 4.5 * info.zj Then
                SpecialEndXyz = ThreeDCalcClass.GetExpendPt(r1Xyz, -edgeNormal, (downSpace - tdbhc) / 304.8)
            End If

            ' Built from the unmoved r1, with the last flag False.
            Dim upNodeCalc As NodeCalcClass = Set_ATaOrAtb_Node_AnchorUpperSteady(r2Xyz, r1Xyz, info, para, stairRun, style, isAddHook, False)
            Dim xyzList As New List(Of XYZ)
            If Not ThreeDCalcClass.IsXYZDblNothing(SpecialEndXyz) Then
                xyzList.Add(SpecialEndXyz)
            End If
            xyzList.Add(r1Xyz)
            xyzList.Add(r2Xyz)
            ' Only the end hook switches to Right, and only when the upper node carries exactly
            ' two points; the start hook stays Left even when there is a bottom leg.
            If upNodeCalc IsNot Nothing AndAlso upNodeCalc.arrXyz.Length = 2 Then
                h2RarHook = RebarHookOrientation.Right
            End If
            Dim expendPt As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 2), -para.moveVert, sLen / 304.8)
            Dim expendPt1 As XYZ = ThreeDCalcClass.GetExpendPt(xyzList(xyzList.Count - 1), -para.moveVert, sLen / 304.8)
            Dim diLen As Double = ThreeDCalcClass.CalcDistance(expendPt, endXyz)
            Dim diLen1 As Double = ThreeDCalcClass.CalcDistance(expendPt1, startXyz)
            If diLen < kx Then
                kx = diLen
                fbjStartXyz = expendPt
            End If
            If diLen1 < kx1 Then
                kx1 = diLen1
                fbjEndXyz = expendPt1
            End If

            '   计算接头标注信息
            Dim jsjStr As String = ""
            Dim ptStr As String = ""
            SetRebarJsJ(xyzList, jsjStr, ptStr, Nothing, upNodeCalc)
            Dim gjFullName As String = name & gjName
            ' The flag after the hook sides is True here and False in the other two layer
            ' routines.
            CalcNewRebar(info.gjxx, gjFullName, gjName, info.zj, info.lb, ClassName, ClassName, info.djType, xyzList, jsjStr, ptStr, info.barType, 1, JMValue, 0, Nothing, isAddHook, "?", "?", RebarStyle.Standard, h1RarHook, h2RarHook, True, Nothing, True)
        Next
        ' Here the start-side point comes first, the reverse of the other two routines.
        fbjArr = {fbjStartXyz, fbjEndXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, tdDownAnchorLen)
    End Sub

    ''' <summary>
    ''' Adds up to two extra bar records, each cloned from the given module and named "梯段附加钢筋2" or
    ''' "梯段附加钢筋4". Each spec is handled independently and skipped when AnalyRebarInfo returns
    ''' Nothing.
    ''' </summary>
    Private Sub Set_StairRun_ATa_FJZJ(zdfjzj As String, ydfjzj As String, mode As SteelModuleDb)
        Dim reinInfo As ReinInfoAnalyClass = AnalyRebarInfo(zdfjzj)
        If reinInfo IsNot Nothing Then
            Dim Gs As Integer = reinInfo.gs
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            ' The clone keeps the template's other values. Th, Gh, diameter, count and grade are
            ' overwritten, and Gsjss is cleared.
            Dim newSteel As SteelModuleDb = CopyModeValue(mode)
            newSteel.Th = name & "梯段附加钢筋2"
            newSteel.Gh = zdfjzj
            newSteel.Gsjss = ""
            newSteel.Zj = zj
            newSteel.Gs = Gs
            newSteel.Lb = lb
            ' Runs after the overwrites, so this initialisation and the recalculation that follows
            ' see the new spec values before the record is stored.
            newSteel.InitCalcModule(CBase, Me.kzdj, Me.tqd, Me.djjtmjbfl, ParamMgr.CustomPrjParam)
            newSteel.ReCalcModeValue()
            PubModule.CalDoc.CalResultMgr.AddGjmodeRebar(newSteel)
        End If
        reinInfo = AnalyRebarInfo(ydfjzj)
        If reinInfo IsNot Nothing Then
            Dim Gs As Integer = reinInfo.gs
            Dim zj As Double = reinInfo.zj
            Dim lb As String = reinInfo.lb
            Dim newSteel As SteelModuleDb = CopyModeValue(mode)
            newSteel.Th = name & "梯段附加钢筋4"
            newSteel.Gh = ydfjzj
            newSteel.Gsjss = ""
            newSteel.Zj = zj
            newSteel.Gs = Gs
            newSteel.Lb = lb
            newSteel.InitCalcModule(CBase, Me.kzdj, Me.tqd, Me.djjtmjbfl, ParamMgr.CustomPrjParam)
            newSteel.ReCalcModeValue()
            PubModule.CalDoc.CalResultMgr.AddGjmodeRebar(newSteel)
        End If

    End Sub
    ''' <summary>
    ''' Wraps SteelModuleDb.Clone. Callers change the returned module and store it as a separate
    ''' record.
    ''' </summary>
    Private Function CopyModeValue(oldMode As SteelModuleDb) As SteelModuleDb
        Dim newMode As SteelModuleDb = oldMode.Clone()
        Return newMode
    End Function
#End Region

#Region "ATc新版本 16G"
    ''' <summary>
    ''' Same layer sequence as the ATa layout, using the ATc layer routines. Instead of extra bars,
    ''' it adds inner and outer edge bars based on the Ⅰ2 module.
    ''' </summary>
    Private Sub Arrange_16G_ATc(stairRun As StairRunClass, calcPara As StairCalcParaClass, paraCol As Collection, Optional style As String = "16G101-2")
        Dim hDistance As Double
        Dim sp As XYZ = Nothing
        Dim ep As XYZ = Nothing
        '顶部上排筋
        hDistance = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        CalcStartAndEndXyz(hDistance, calcPara, sp, ep, CalcDiffLen(tbHou, calcPara))
        Dim fbjArr() As XYZ = Nothing
        Dim tdUpRebarInfo As String = paraCol("TDSWZJ").ToString
        Set_New_StairRun_ATc_TBXBZJ(tdUpRebarInfo, "Ⅰ1", style, sp, ep, stairRun, calcPara, fbjArr)
        If fbjArr IsNot Nothing Then
            Dim tdUpFbj As String = paraCol("FBJSWZJ").ToString
            Set_Stair_Fbj(tdUpFbj, "Ⅰ3", sp, fbjArr(0), fbjArr(1), New Double() {tdbhc, tdbhc}, stairRun, calcPara, Nothing, 1, True, Nothing)
        End If
        '顶部下排筋
        hDistance = tdbhc / calcPara.SinValue / 304.8
        CalcStartAndEndXyz(hDistance, calcPara, sp, ep, 0)
        fbjArr = Nothing
        Dim tdDownRebarInfo As String = paraCol("TDSBZJ").ToString
        Set_New_StairRun_ATc_TBSBZJ(tdDownRebarInfo, "Ⅰ2", style, sp, ep, stairRun, calcPara, fbjArr)
        Dim modTD As SteelModuleDb = PubModule.CalDoc.CalResultMgr.GetNewLastSteelModule(Me.curEle.Id.IntegerValue)
        If fbjArr IsNot Nothing Then
            Dim tdDownFbj As String = paraCol("FBJXBZJ").ToString
            Set_Stair_Fbj(tdDownFbj, "Ⅰ4", sp, fbjArr(0), fbjArr(1), New Double() {tdbhc, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        If modTD IsNot Nothing Then
            If modTD.Th.Contains("Ⅰ2") Then
                ' At this point sp and ep hold the second layer's points, since the first layer's
                ' were overwritten. Their distance is rounded to a whole number and passed on as a
                ' length.
                Dim sp1 As Double = Math.Round(ThreeDCalcClass.CalcDistance(sp, ep))
                Dim BYGJzj As Double = 0
                Dim BySCBJL As String = ""
                Dim BySMBJL As String = ""
                ' Optional settings: the spacing is taken only when present and numeric, otherwise
                ' 0, and both strings default to empty.
                If paraCol.Contains("梯段收边板筋间距") AndAlso IsNumeric(paraCol("梯段收边板筋间距")) Then
                    BYGJzj = paraCol("梯段收边板筋间距")
                End If
                If paraCol.Contains("TDSCBJL") Then
                    BySCBJL = paraCol("TDSCBJL")
                End If
                If paraCol.Contains("TDSMBJL") Then
                    BySMBJL = paraCol("TDSMBJL")
                End If
                ' Called twice with the same inputs, once for "斜板内筋" and once for "斜板外筋".
                Set_StairRun_ATc_BYGJ(modTD, BYGJzj, BySCBJL, BySMBJL, "斜板内筋", sp1, stairRun, calcPara)
                Set_StairRun_ATc_BYGJ(modTD, BYGJzj, BySCBJL, BySMBJL, "斜板外筋", sp1, stairRun, calcPara)
            End If
        End If
    End Sub
#End Region

End Class
