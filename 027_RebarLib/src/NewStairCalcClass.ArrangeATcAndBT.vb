' Lays out reinforcement for a Revit stair run: longitudinal bars of a run that anchor in a
' landing, their distribution bars, the second-span bars, and the full bar set for the BT style.
' Each longitudinal routine parses a spacing string into bar info and offsets the base line by the
' edge spacing. It then shifts each bar across the run by its own move length, builds start and
' end anchor nodes, and passes the points to CalcNewRebar. While looping it keeps the shifted
' points nearest each side and returns them through fbjArr. Arrange_16G_BT calls the routines in
' sequence and places distribution bars from each fbjArr through Set_Stair_Fbj.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarEngine
Imports RebarEngine.Calculate
Imports Func
Imports RebarFunc
Imports GraphicsMathLib
Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
    '保存所有梁信息的字典


    ''' <summary>
    ''' 布置上部纵筋端部在中间休息板锚固的梯段所生成的钢筋，如支座一侧不在休息平台内，则在PC-End点为节点，然后在左下点为节点布置钢筋，即在平台上部布置一根纵筋，
    ''' 该纵筋的左端伸入另一支座，另一端弯折向中间休息板，该纵筋弯折长度为5h（h为中间休息板的厚度）
    ''' 在长度计算中，考虑中间休息板的厚度
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="startXyz"></param>
    ''' <param name="endXyz"></param>
    ''' <param name="stairRun"></param>
    ''' <param name="para"></param>
    ''' <remarks></remarks>
    Private Sub Set_New_StairRun_ATc_TBXBZJ(ByVal gjxx As String, ByVal gjName As String, ByVal style As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass, ByRef fbjArr() As XYZ)

        ' AnalyzeRebarInfo fills remainGj and remainGjJm, and CalcLayoutMoveLen reads them later,
        ' so each bar's offset takes the leftover width into account.
        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjJm As Double = 0

        Dim jsNum As Integer = 0
        Dim jsJm As String = GetTDBottomQBJL()
        Dim rebarInfoArr() As ReinInfoAnalyClass = Nothing
        ' Bar info is parsed against the run width, cover tdbhc and edge spacing jsJm. If parsing
        ' fails the sub returns at once, and fbjArr keeps the value the caller passed in, which is
        ' Nothing from Arrange_16G_BT.
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, jsJm, rebarInfoArr, remainGjJm, remainGj, 2) = False Then
            Exit Sub
        End If

        ' The count comes from the first entry. The loop reads rebarInfoArr(i Mod 2), so bars
        ' alternate between the first two entries: bar 0 uses entry 0, bar 1 uses entry 1, bar 2
        ' uses entry 0 again.
        jsNum = rebarInfoArr(0).gs

        ' Runs before moveLenGX is measured, so every distance below uses the points as they are
        ' after this call.
        SetTheStartOffset(startXyz, endXyz, para.moveVert, jsJm)

        ' One count-formula text, built from cover, run width, twice the edge spacing and the
        ' spacing, is attached to every bar in the loop.
        Dim calcForm As String = SetNumericalCalculationFormula(calcAccuracy, 混凝土保护层厚度 & stairRun.tdWidth & 减号 & jsJm & 乘号2 & rebarInfoArr(0).JM)

        Dim RunFDYJfbz As String = 混凝土保护层厚度 & stairRun.tbWidth & 加上标准弯钩长度 & stairRun.tbWidth & 右弯折 & stairRun.tbHeight & 同排筋
        Dim runAtokuoxiangfx As New XYZ(para.lineVert.X, para.lineVert.Y, 0)
        Dim hookOri1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim hookOri2 As RebarHookOrientation = RebarHookOrientation.Left

        ' The full base-line length is the starting threshold. If no bar comes closer, fbjStartXyz
        ' and fbjEndXyz stay at the unshifted ends.
        Dim moveLenGX As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim minGX As Double = moveLenGX
        Dim maxGX As Double = moveLenGX
        Dim fbjStartXyz As XYZ = startXyz
        Dim fbjEndXyz As XYZ = endXyz
        For i = 0 To jsNum - 1
            hookOri1 = RebarHookOrientation.Left
            hookOri2 = RebarHookOrientation.Left
            Dim virate As Integer = i Mod 2
            Dim jsinfo As ReinInfoAnalyClass = rebarInfoArr(virate)
            Dim addHook As Boolean = CheckIsAddHook(isHook, jsinfo.lb)
            ' CalcLayoutMoveLen returns millimetres, and dividing by 304.8 converts them to feet,
            ' Revit's internal length unit. For example, 150 mm gives about 0.492 ft.
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, jsNum, jsinfo.zj, remainGjJm, remainGj)
            '两个偏移点的计算
            Dim newStartXyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim newEndXyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)
            '求中间点的坐标，需要连接两条边，因此也需要关联平台的左下点的位置
            Dim PC_Left_Xyz As XYZ = New XYZ(para.startXyz.X, para.startXyz.Y, startXyz.Z)
            ' Measures from the start point to the landing's lower-left corner, which is lifted to
            ' the start point's elevation, using the run solid.
            Dim yDis As Double = GetStairRunSPLen(startXyz, PC_Left_Xyz, stairRun.solid)
            Dim middleXyz As XYZ = Nothing
            ' A bend point is added only when yDis exceeds cover plus 25 mm. It is pulled back
            ' against the horizontal lineVert by yDis minus cover. For example, yDis 200 and tdbhc
            ' 20 give 180 mm, about 0.59 ft, and the bar gets three points.
            If yDis > tdbhc + 25 Then '如果梯梁的高度超出
                middleXyz = ThreeDCalcClass.GetExpendPt(newStartXyz, -runAtokuoxiangfx, (yDis - tdbhc) / 304.8)
            End If
            Dim xyzArr() As XYZ = Nothing
            ' IsXYZDblNothing detects that no bend point was made, which leaves a straight
            ' two-point bar.
            If ThreeDCalcClass.IsXYZDblNothing(middleXyz) Then
                xyzArr = {newStartXyz, newEndXyz}
            Else
                xyzArr = {middleXyz, newStartXyz, newEndXyz}
            End If
            '构成节点
            Dim starNode As NodeCalcClass = Nothing
            '构件节点
            Dim endNode As NodeCalcClass = Nothing
            ' Lower-girder anchorage is tried only when the girder can be found in
            ' IntersectEleDic, keyed by its element id's integer value.
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim downGrider As GirderInfoClass = IntersectEleDic.Item(stairRun.DownGrider.Id.IntegerValue)
                '判断是否为梯梁
                If JudgeAnchorLowerGirderXyz(xyzArr, downGrider) Then
                    ' The direction runs from the second point toward the first, so the anchor
                    ' node extends the bar beyond its first point into the girder.
                    Dim downDir As XYZ = xyzArr(0) - xyzArr(1)
                    starNode = Set_Node_AnchorLowerBeam(xyzArr(0), jsinfo, downDir, style, downGrider, addHook, False)
                End If

            End If

            ' The end node always anchors into the upper landing. Here the last argument is False,
            ' while the TBSBZJ variant passes True.
            endNode = Set_ATaOrAtb_Node_AnchorUpperSteady(newEndXyz, newStartXyz, jsinfo, para, stairRun, style, addHook, False)
            '为了获取顺时针转动的远点，并求得点的数组，此处使用转向前的数组来确定顺时针转动的顶点
            Dim tempList As New List(Of XYZ)
            If xyzArr IsNot Nothing Then
                tempList = xyzArr.ToList
            Else
                If ThreeDCalcClass.IsXYZDblNothing(middleXyz) = False Then
                    tempList.Add(middleXyz)
                End If
                tempList.Add(newStartXyz)
                tempList.Add(newEndXyz)
            End If
            ' The last two points form the straight segment. Moving them back by moveLen along
            ' -moveVert before measuring lets every bar be compared against the same base ends.
            ' The strict less-than means a tie keeps the earlier bar.
            Dim fbjStartPt As XYZ = ThreeDCalcClass.GetExpendPt(tempList(tempList.Count - 2), -para.moveVert, moveLen / 304.8)
            Dim fbjEndPt As XYZ = ThreeDCalcClass.GetExpendPt(tempList(tempList.Count - 1), -para.moveVert, moveLen / 304.8)
            '顺时针转动的梁矩形配筋线到构件边的距离
            Dim tempGX As Double = ThreeDCalcClass.CalcDistance(fbjStartPt, endXyz)
            '逆时针转动的距离
            Dim otherSideTempGX As Double = ThreeDCalcClass.CalcDistance(fbjEndPt, startXyz)
            '寻找最小的距离
            If tempGX < minGX Then
                minGX = tempGX
                fbjStartXyz = fbjStartPt
            End If
            If otherSideTempGX < maxGX Then
                maxGX = otherSideTempGX
                fbjEndXyz = fbjEndPt
            End If
            ' Hooks are reset to Left at the top of each iteration, so only this call can turn
            ' them Right for the current bar.
            Set_ATc_TBXBZJ_HookOri(tempList.Count, hookOri1, hookOri2, starNode, endNode)
            Dim movCenterStr As String = ""
            Dim movAnchorStr As String = ""
            ' SetRebarJsJ fills movCenterStr and movAnchorStr from the points and both nodes.
            ' Either node may be Nothing here, and both strings are passed to CalcNewRebar.
            SetRebarJsJ(tempList, movCenterStr, movAnchorStr, starNode, endNode)

            Dim rebarItemName As String = name & gjName
            ' Each iteration creates one bar with quantity 1, so the total bar count equals jsNum.
            CalcNewRebar(jsinfo.gjxx, rebarItemName, gjName, jsinfo.zj, jsinfo.lb, ClassName, ClassName, jsinfo.djType, tempList, movCenterStr, movAnchorStr, jsinfo.barType, 1, calcForm, 0, Nothing, addHook, 保护层每米根数, 保护层每米根数, RebarStyle.Standard, hookOri1, hookOri2, False, Nothing, True)
        Next
        ' The order is start then end. The TBSBZJ variant returns the two points reversed, and
        ' downstream distribution placement depends on this order.
        fbjArr = {fbjStartXyz, fbjEndXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, jsJm)
    End Sub

    ''' <summary>
    ''' 根据节点数量设置钢筋两端的弯钩方向
    ''' </summary>
    ''' <param name="oriNum"></param>
    ''' <param name="sHooko"></param>
    ''' <param name="eHooko"></param>
    ''' <param name="begNode"></param>
    ''' <param name="endNode"></param>
    ''' <remarks></remarks>
    Private Sub Set_ATc_TBXBZJ_HookOri(ByVal oriNum As Integer, ByRef sHooko As RebarHookOrientation, ByRef eHooko As RebarHookOrientation, ByVal begNode As NodeCalcClass, ByVal endNode As NodeCalcClass)

        ' A missing node leaves its length at 0, which the tests below treat like any length other
        ' than 2.
        Dim sArrLen As Integer = 0
        Dim eArrLen As Integer = 0
        If begNode IsNot Nothing Then
            sArrLen = begNode.arrXyz.Length
        End If
        If endNode IsNot Nothing Then
            eArrLen = endNode.arrXyz.Length
        End If

        ' With a straight two-point bar, the end whose node does not have two points is set to
        ' Right, and the other keeps its incoming value. For example, sArrLen 2 and eArrLen 3 set
        ' eHooko Right. When both or neither node has two points, nothing changes.
        If oriNum = 2 Then
            ''制定要求如下：
            ''            梯段支座处为平台（梯梁），上部跨中（始）筋穿过梁的钢筋伸至另一侧支座，并支座直段为15d；
            If sArrLen = 2 AndAlso eArrLen <> 2 Then
                '始末节点
                eHooko = RebarHookOrientation.Right
            End If

            If sArrLen <> 2 AndAlso eArrLen = 2 Then
                '起始节点为梁，末节点为梯段直段
                '始末节点
                sHooko = RebarHookOrientation.Right
            End If

        ElseIf oriNum = 3 Then
            ' With a three-point bent bar, either one-sided case changes only the end hook. sHooko
            ' stays as passed in.
            If sArrLen = 2 AndAlso eArrLen <> 2 Then
                eHooko = RebarHookOrientation.Right
            End If

            If sArrLen <> 2 AndAlso eArrLen = 2 Then
                '起始节点为梁，末节点为梯段直段
                eHooko = RebarHookOrientation.Right
            End If
        End If
    End Sub
    ''' <summary>
    ''' 布置上部相等的梯段筋,支座一侧在平台内的布置段
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="startXyz"></param>
    ''' <param name="endXyz"></param>
    ''' <param name="stairRun"></param>
    ''' <param name="para"></param>
    ''' <remarks>休息板的厚度需要进行转换，
    ''' 此处需要根据左右边的上边与顶部的关系进行判断，1、两端均位于平台内，则穿过端部在平台端部锚固，增加一个节点，在平台内向下偏移
    ''' 2、一端位于平台内，另一端在平台外，得到平台端锚固的为节点一，另一端数学关系为节点二，然后向下偏移
    ''' 3、两端均位于平台外，则在数据关系上，为节点一、节点二
    ''' </remarks>
    Private Sub Set_New_StairRun_ATc_TBSBZJ(ByVal gjxx As String, ByVal gjName As String, ByVal style As String, ByVal startXyz As XYZ, ByVal endXyz As XYZ, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass, ByRef fbjArr() As XYZ)

        Dim remainGj As RemainGjClass = Nothing
        Dim remainGjJm As Double = 0


        Dim jsNum As Integer = 0
        ' Uses the upper edge spacing, where the TBXBZJ variant uses GetTDBottomQBJL.
        Dim jsJm As String = GetTDUpQBJL()
        Dim rebarInfoArr() As ReinInfoAnalyClass = Nothing
        If AnalyzeRebarInfo(tdbhc, gjxx, stairRun.tdWidth, jsJm, rebarInfoArr, remainGjJm, remainGj, 2) = False Then
            Exit Sub
        End If

        jsNum = rebarInfoArr(0).gs

        SetTheStartOffset(startXyz, endXyz, para.moveVert, jsJm)

        Dim calcForm As String = SetNumericalCalculationFormula(calcAccuracy, 混凝土保护层厚度 & stairRun.tdWidth & 减号 & jsJm & 乘号2 & rebarInfoArr(0).JM)

        Dim RunFDYJfbz As String = 混凝土保护层厚度 & stairRun.tbWidth & 加上标准弯钩长度 & stairRun.tbWidth & 右弯折 & stairRun.tbHeight & 同排筋

        Dim hookOri1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim hookOri2 As RebarHookOrientation = RebarHookOrientation.Left

        Dim moveLenGX As Double = ThreeDCalcClass.CalcDistance(startXyz, endXyz)
        Dim minGX As Double = moveLenGX   '顺时针转动的距离
        Dim maxGX As Double = moveLenGX
        Dim fbjStartXyz As XYZ = startXyz
        Dim fbjEndXyz As XYZ = endXyz
        For i = 0 To jsNum - 1
            hookOri1 = RebarHookOrientation.Left
            hookOri2 = RebarHookOrientation.Left
            Dim virate As Integer = i Mod 2
            Dim jsinfo As ReinInfoAnalyClass = rebarInfoArr(virate)
            Dim addHook As Boolean = CheckIsAddHook(isHook, jsinfo.lb)
            Dim moveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, jsNum, jsinfo.zj, remainGjJm, remainGj)
            '两个偏移点的计算
            Dim newStartXyz As XYZ = ThreeDCalcClass.GetExpendPt(startXyz, para.moveVert, moveLen / 304.8)
            Dim newEndXyz As XYZ = ThreeDCalcClass.GetExpendPt(endXyz, para.moveVert, moveLen / 304.8)

            '构成节点
            Dim starNode As NodeCalcClass = Nothing
            '构件节点
            Dim endNode As NodeCalcClass = Nothing
            If IsCanGetGirderInfo(stairRun.DownGrider) Then
                Dim downGrider As GirderInfoClass = IntersectEleDic.Item(stairRun.DownGrider.Id.IntegerValue)
                '判断是否为梯梁
                If WhetherAnchorGirder(newStartXyz, newEndXyz, downGrider.solid) Then
                    starNode = Set_Node_AnchorLowerBeam(newStartXyz, jsinfo, -para.lineVert, style, downGrider, addHook, True)
                End If

            End If

            endNode = Set_ATaOrAtb_Node_AnchorUpperSteady(newEndXyz, newStartXyz, jsinfo, para, stairRun, style, addHook, True)

            ' This variant always uses exactly two points, so Count - 2 and Count - 1 below are
            ' the start and end.
            Dim xyzArr As New List(Of XYZ)
            xyzArr.Add(newStartXyz)

            xyzArr.Add(newEndXyz)

            Dim fbjStartPt As XYZ = ThreeDCalcClass.GetExpendPt(xyzArr(xyzArr.Count - 2), -para.moveVert, moveLen / 304.8)
            Dim fbjEndPt As XYZ = ThreeDCalcClass.GetExpendPt(xyzArr(xyzArr.Count - 1), -para.moveVert, moveLen / 304.8)
            '顺时针转动的梁矩形配筋线到构件边的距离
            Dim tempGX As Double = ThreeDCalcClass.CalcDistance(fbjStartPt, endXyz)
            '逆时针转动的距离
            Dim otherSideTempGX As Double = ThreeDCalcClass.CalcDistance(fbjEndPt, startXyz)
            '寻找最小的距离
            If tempGX < minGX Then
                minGX = tempGX
                fbjStartXyz = fbjStartPt
            End If
            If otherSideTempGX < maxGX Then
                maxGX = otherSideTempGX
                fbjEndXyz = fbjEndPt
            End If

            Dim movCenterStr As String = ""
            Dim movAnchorStr As String = ""
            SetRebarJsJ(xyzArr, movCenterStr, movAnchorStr, starNode, endNode)
            Dim rebarItemName As String = name & gjName
            CalcNewRebar(jsinfo.gjxx, rebarItemName, gjName, jsinfo.zj, jsinfo.lb, ClassName, ClassName, jsinfo.djType, xyzArr, movCenterStr, movAnchorStr, jsinfo.barType, 1, calcForm, 0, Nothing, addHook, 保护层每米根数, 保护层每米根数, RebarStyle.Standard, hookOri1, hookOri2, False, Nothing, True)
        Next
        ' The order is end then start, reversed relative to Set_New_StairRun_ATc_TBXBZJ.
        fbjArr = {fbjEndXyz, fbjStartXyz}
        SetFbjArrOffset(fbjArr, -para.moveVert, jsJm)
    End Sub

    ''' <summary>
    ''' 2017-4-3
    ''' 布置连体结构的第二跨钢筋下部钢筋支座一侧在平台上表面下
    ''' 计算出分布筋以起始支座的中心线上点为定位点
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Set_StairRun_ATc_BYGJ(ByVal mode As RebarEngine.SteelModuleDb, ByVal bygjk As Double, ByVal bygjzj As String, ByVal bygjgj As String, ByVal gjName As String, ByVal oriLen As Double, ByVal stairRun As StairRunClass, ByVal para As StairCalcParaClass)
        ' The first part runs only when bygjzj parses. It registers one module-based rebar entry
        ' with the result manager.
        Dim reinforInfo As ReinInfoAnalyClass = AnalyRebarInfo(bygjzj)
        If reinforInfo Is Nothing = False Then
            Dim bygjgs As Integer = reinforInfo.gs '岐钢数
            Dim bygjZjVal As Double = reinforInfo.zj '筋的直径
            Dim bygjinfo As String = reinforInfo.lb '构件信息

            ' Fields are assigned before InitCalcModule and ReCalcModeValue, so the single-bar
            ' length is computed from the values set here.
            Dim calcPro As RebarEngine.SteelModuleDb = CopyModeValue(mode)
            calcPro.Th = name & 底部 & gjName & 分布筋
            calcPro.Gh = bygjzj
            calcPro.Gsjss = ""
            calcPro.Zj = CStr(bygjZjVal)
            calcPro.Gs = bygjgs
            calcPro.Lb = bygjinfo
            calcPro.InitCalcModule(CBase, kzdj, tqd, djjtmjbfl, ParamMgr.CustomPrjParam)
            '计算单根长度
            calcPro.ReCalcModeValue()
            PubModule.CalDoc.CalResultMgr.AddGjmodeRebar(calcPro)
        End If

        reinforInfo = AnalyRebarInfo(bygjgj)
        ' The second part places the stirrup-like bars from bygjgj, and only when that string
        ' parses.
        If Not reinforInfo Is Nothing AndAlso IsNumeric(bygjk) Then
            Dim Zj As Double = reinforInfo.zj
            Dim JM As Double = reinforInfo.JM
            Dim gjinfo As String = reinforInfo.lb
            Dim gjgg As String = 混凝土保护层厚度 & stairRun.tbWidth & 加上标准弯钩长度 & stairRun.tbWidth & 右弯折 & stairRun.tbHeight & 同排筋

            ' The count is oriLen divided by the spacing, rounded by calcAccuracy. For example,
            ' 1500 / 200 gives 7.5 before rounding. A count of zero or less ends the sub without
            ' placing bars.
            Dim bygjksz As Integer = SetNumericalValueByPrecision(calcAccuracy, oriLen / JM)

            If bygjksz <= 0 Then
                Exit Sub
            End If

            Dim calcFormula As String = SetNumericalCalculationFormula(calcAccuracy, oriLen & 除 & JM)
            Dim RunFDYJfbz As String = 同排筋

            ' The shape text uses StrudDeep and bygjk, each reduced by the cover tdbhc, as the two
            ' bent legs.
            Dim qd As String = 混凝土保护层厚度 & stairRun.StrudDeep & 减号 & tdbhc & 右弯折 & bygjk & 减号 & tdbhc & 右弯折
            Dim myStyle As String = ""
            If gjinfo.Contains(C8G4) Then
                myStyle = GTCPTCL
            ElseIf gjinfo.Contains(C10G5) Then
                myStyle = GTCPTCL
            ElseIf gjinfo.Contains(C12G6) OrElse gjinfo.Contains(C18G9) Then
                myStyle = GTCPTCL
            Else
                If Zj <= 25 Then
                    myStyle = GTCPTCL
                Else
                    myStyle = GTCPTCL
                End If
            End If
            ' Every branch above produces the same style, which is then wrapped in the cover
            ' prefix and the same-row suffix.
            myStyle = 混凝土保护层厚度 & myStyle & 同排筋
            Dim itemg As String = name & 底部 & gjName & 第四种分布筋
            Dim redata As New CxRebarDataClass(bygjksz, 209, True, "间距", "间距")
            CalcCxRebar(CBase, redata, ClassName, CBase.Id, CBase.Name, itemg, itemg, bygjgj, Zj, gjinfo, ClassName, reinforInfo.djType, qd, RunFDYJfbz, calcFormula, 0, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' 布置梯段的平台段钢筋：一边伸入平台，另一边伸入平台多个梯段
    ''' </summary>
    ''' <param name="stairRun"></param>
    ''' <param name="calcPara"></param>
    ''' <param name="paraCol"></param>
    ''' <param name="style"></param>
    ''' <remarks></remarks>
    Private Sub Arrange_16G_BT(stairRun As StairRunClass, calcPara As StairCalcParaClass, paraCol As Microsoft.VisualBasic.Collection, Optional ByVal style As String = "16G101-2-BT")

        ' With no preceding landing the length is the rounded run length. With one, CalcLnLength
        ' is added. For example, 3000 + 600 gives 3600.
        Dim offsetGJG As Double = System.Math.Round(stairRun.len)
        Dim preStairLand As StairLandClass = stairRun.PreLandClass
        If preStairLand Is Nothing = False Then
            offsetGJG = System.Math.Round(CalcLnLength(calcPara, stairRun, preStairLand, True) + stairRun.len)
        End If


        ' The vertical offset subtracts the cover projected onto the slope, tdbhc / SinValue, and
        ' converts to feet. For example, 150 − 20 / 0.5 = 110 mm, about 0.361 ft.
        Dim moveHei As Double = (calcPara.offsetHeight - tdbhc / calcPara.SinValue) / 304.8
        Dim startXyz As XYZ = Nothing
        Dim endXyz As XYZ = Nothing
        ' CalcStartAndEndXyz fills startXyz and endXyz. The last argument is a length difference
        ' derived from tbHou.
        CalcStartAndEndXyz(moveHei, calcPara, startXyz, endXyz, CalcDiffLen(tbHou, calcPara))
        Dim fbjArr() As XYZ = Nothing
        Dim gjxx As String = paraCol(底部2).ToString
        '布置上部跨中钢筋ATbSBZJ/ATBXBZJ
        Set_New_StairRun_BT_TBDJ(gjxx, 底部1, style, startXyz, endXyz, stairRun, calcPara, preStairLand, fbjArr)

        ' Distribution bars are placed only when the longitudinal routine returned edge points.
        If fbjArr IsNot Nothing Then
            Dim fbjgjxx As String = paraCol(底部4).ToString
            '布置上部跨中钢筋分布筋ABao/AQao
            Set_StairRun_BT_Fbj(fbjgjxx, DBLTZBHC, startXyz, fbjArr, stairRun, preStairLand, calcPara, True)
        End If

        '布置梯段上部跨中（始）筋与支座筋
        moveHei = tdbhc / calcPara.SinValue / 304.8
        ' The second line sits only the projected cover away, with no length difference, and
        ' CalcStartAndEnd then adjusts both ends.
        CalcStartAndEndXyz(moveHei, calcPara, startXyz, endXyz, 0)
        CalcStartAndEnd(stairRun, calcPara, startXyz, endXyz)

        ' fbjArr is reset before each routine so that points left from the previous bar set cannot
        ' trigger distribution bars again.
        fbjArr = Nothing
        Dim calcForm As String = FormatString(GetCalcSetValueByName(mCalcName & 上部相等正号钢筋计算值))
        Dim gjxx1 As String = paraCol(底部3).ToString
        Set_StairRun_UpperFWJ(gjxx1, JFDZDBHC, calcForm, offsetGJG, style, startXyz, endXyz, stairRun, calcPara, fbjArr)
        If fbjArr Is Nothing = False Then
            Dim gjxx2 As String = paraCol(YXDZHyGXWJ).ToString
            ' The offset pair {tdbhc, tdbhc} applies cover at both ends of the distribution range.
            ' Later calls use {0, tdbhc} or {tdbhc, 0} to apply it at one end only.
            Set_Stair_Fbj(gjxx2, DBLTZBHC, startXyz, fbjArr(0), fbjArr(1), {tdbhc, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        Dim gjxx0 As String = paraCol(底部1).ToString
        fbjArr = Nothing
        Dim gjxx3 As String = paraCol(下部直发弯纤维).ToString

        '上部分布筋，上部的长度,不根据62新图的定位确定，按照11图集定位
        '2-5(2) 2-11(1)椭圆放射分布筋的计算以休息板的立轴线为定位点
        Set_New_StairRun_BT_XDPBFWJ(gjxx3, XDPBFWJ, stairRun.len, style, startXyz, endXyz, stairRun, calcPara, preStairLand, fbjArr)

        If fbjArr Is Nothing = False Then

            Set_Stair_Fbj(gjxx0, DBLTZBHC, startXyz, fbjArr(0), fbjArr(1), {0, tdbhc}, stairRun, calcPara, Nothing, 1, False, Nothing)
        End If
        fbjArr = Nothing
        ' Bars toward the preceding landing are laid only when that landing exists, and their
        ' distribution bars are placed in mode 2 with BasisZ.
        If preStairLand Is Nothing = False Then

            Arrange_New_SWSX_TBSBZJ1(gjxx3, XDPBFWJ, style, startXyz, endXyz, stairRun, calcPara, preStairLand, fbjArr)
            If fbjArr Is Nothing = False Then
                Set_Stair_Fbj(gjxx0, DBLTZBHC, startXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, calcPara, preStairLand, 2, False, XYZ.BasisZ)
            End If
        End If
    End Sub

    Private Sub Set_StairRun_BT_Fbj(ByVal gjxx As String, ByVal gjName As String, ByVal runOriXyz As XYZ, ByVal fbjArr() As XYZ, ByVal stairRun As StairRunClass, ByVal stairLand As StairLandClass, ByVal para As StairCalcParaClass, ByVal isTowardUp As Boolean)
        '计算上部跨中钢筋的定位点，定位点不超过平台的上表面2015
        If fbjArr.Length = 2 Then
            Dim downDir As XYZ = fbjArr(0) - fbjArr(1)
            Dim tempAng As Double = downDir.AngleTo(XYZ.BasisZ)
            If Math.Abs(tempAng - Math.PI / 2) < 0.0001 Then
                Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, para, stairLand, 1, isTowardUp, XYZ.BasisZ)
            Else
                Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {0, tdbhc}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
            End If
        Else
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(0), fbjArr(1), {tdbhc, 0}, stairRun, para, stairLand, 2, isTowardUp, XYZ.BasisZ)
            Set_Stair_Fbj(gjxx, gjName, runOriXyz, fbjArr(1), fbjArr(2), {0, tdbhc}, stairRun, para, Nothing, 1, isTowardUp, Nothing)
        End If
    End Sub
End Class
