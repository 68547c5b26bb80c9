' Generates the rebar for a stair landing slab along one direction. Parallel bar lines are laid
' across the landing outline and clipped to the landing's solid at a working height. Each clipped
' piece becomes a 3D point list whose two ends either anchor into the widest girder found at that
' end or, with no girder there, end at the slab edge with an optional vertical leg; CalcNewRebar
' then receives the points and label text. Set_New_StairLand_ZYBZ reads class state such as
' angCol, tdbhc, tbHou, ptbbhc, isHook, IntersectEleDic, name and ClassName, so that state must be
' filled before it runs. Plan lengths are in millimetres and are divided by 304.8 when they become
' Revit foot coordinates.
Imports BaseControlLib
Imports RebarFunc
Imports Func
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports DataStructureLib
Imports RebarEngine
Imports RebarEngine.JssConstData


Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
#Region "新楼板出筋"
    ''' <summary>
    ''' isTowardsUp picks the layer: True places bars near the landing bottom with end legs turned
    ''' up (+Z); False places them under the top face with legs turned down. The method exits
    ''' without output when gjxx cannot be parsed by AnalyRebarInfo.
    ''' </summary>
    Private Sub Set_New_StairLand_ZYBZ(ByVal gjName As String, ByVal gjxx As String, ByVal ps As PointDouble(), ByVal stairLand As StairLandClass, ByVal isTowardsUp As Boolean)
        Dim rbInfo As ReinInfoAnalyClass = AnalyRebarInfo(gjxx)
        If rbInfo Is Nothing Then Exit Sub

        ' The stored rotation for this landing is negated, and every bar endpoint is later rotated
        ' by it about stairLand.cpt.
        Dim angle As Double = -CDbl(angCol(stairLand.stairLand.Id.ToString))

        Dim obj As CadLib.GraphicsBlock = stairLand.topObj
        Dim objMbr As CadLib.MBRDoubleVar = obj.DblMbr
        Dim objCenPt As CadLib.PointDouble = stairLand.cpt
        ' jsm supplies the named variables that CalcFormulaValue substitutes into the edge-offset
        ' formulas.
        Dim jsm As New JssMapData(New String() {_上下出筋倍数, _范围内钢筋根数, _锚固长}, New Object() {tdbhc, rbInfo.JM, rbInfo.zj}, False)
        Dim direcPt As XYZ = Nothing
        Dim hookType As RebarHookOrientation = RebarHookOrientation.Left
        '绘制高度,上取正下取0
        Dim tempZ As Double = Math.Round(stairLand.maxZ * 304.8 - (tbHou + ptbbhc))
        Dim isAddHook As Boolean = CheckIsAddHook(isHook, rbInfo.lb)
        Dim mgValue As Double = 0
        Dim mgText As String = ""
        If isTowardsUp = True Then
            direcPt = New XYZ(0, 0, 1)
            ' The bottom layer replaces the height with one measured down by stairLand.Height less
            ' cover. The formula and anchorage text also switch to the bottom variants.
            tempZ = Math.Round(stairLand.maxZ * 304.8 - (stairLand.Height - ptbbhc))
            CalcFormulaValue(GetLandBottomQBJL(), jsm, mgValue, Nothing)
            mgText = GetLandDJMGCD()
        Else
            direcPt = New XYZ(0, 0, -1)
            CalcFormulaValue(GetLandUpQBJL(), jsm, mgValue, Nothing)
            mgText = GetLandMJMGCD()
        End If
        ' Bars run along dirAng, the angle from ps(0) to ps(1); near and far bound the span across
        ' which the bars are spaced.
        Dim dirAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(ps(0), ps(1))
        Dim far As PointDouble = New PointDouble()
        Dim near As PointDouble = New PointDouble()
        TwoDimensionGraphHandle.GetNearPtAndFarPtAlongGroupLine(obj, dirAng, near, far, Nothing)
        Dim lineAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(near, far)
        Dim lineDist As Double = GraphicsMathLib.ComponentMath.CalcDistance(far, near)
        ' Example: lineDist 1500, mgValue 50 and JM 200 give 1400/200 = 7 bars, rounded by the
        ' _面筋根数 precision rule. The pitch is then 1400/6 ≈ 233.3. Math.Max keeps a count of 1 from
        ' dividing by zero; a count of 0 skips the loop.
        Dim redis As Integer = SetNumericalValueByPrecision(_面筋根数, (lineDist - 2 * mgValue) / rbInfo.JM)
        Dim sceneRedis As Double = (lineDist - 2 * mgValue) / Math.Max(redis - 1, 1)
        ' The first bar sits mgValue in from near. Its line is pushed 2*maxMbrLen both ways along
        ' dirAng so it crosses the whole landing before clipping.
        Dim expendBegPt As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(near, lineAng, mgValue)
        Dim extendPt As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(expendBegPt, dirAng, 2 * stairLand.maxMbrLen)
        Dim oppendPt As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(expendBegPt, dirAng + 180, 2 * stairLand.maxMbrLen)

        ' objSolid is the landing outline at tempZ. isoDic holds the cut shapes of intersecting
        ' elements at the same height and is searched for girders at each bar end.
        Dim objSolid As GraphicsBlock = GetPlatFormPureObj(stairLand, tempZ)
        Dim isoDic As Dictionary(Of Integer, Dictionary(Of Integer, CadLib.GraphicsBlock)) = stairLand.GetLandCutObjs(IntersectEleDic, tempZ)
        Dim upAndDown As String = "下方筋:梯板标高" & stairLand.Height - tbHou & "+退保护层" & ptbbhc & "="
        ' Length of the vertical through leg. Example: Height 300, tbHou 120 and ptbbhc 15 give
        ' 300-120-30 = 150.
        Dim value As Double = Math.Round(stairLand.Height - tbHou - 2 * ptbbhc)

        For i As Integer = 0 To redis - 1
            ' Each bar is offset i pitches along lineAng and then rotated, so spacing is worked in
            ' the unrotated frame.
            Dim tempBegPt As PointDouble = ComponentMath.GetExtendPt(extendPt, lineAng, i * sceneRedis)
            Dim tempEndPt As PointDouble = ComponentMath.GetExtendPt(oppendPt, lineAng, i * sceneRedis)
            ComponentMath.RotatePoint(tempBegPt, angle, objCenPt)
            ComponentMath.RotatePoint(tempEndPt, angle, objCenPt)
            Dim nearPtIndex As Integer = 0
            Dim farPtIndex As Integer = 0
            ' The near and far edge indices of oriObj are compared later with each girder's index
            ' to choose bent or straight anchorage.
            GetLandGJMinAndFarLineIndex(tempBegPt, tempEndPt, _
                                        stairLand.oriObj, nearPtIndex, farPtIndex)
            Dim tempObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(tempBegPt, tempEndPt)
            ' Clipping can split one bar line into several pieces, and each piece becomes its own
            ' bar. Pieces shorter than 35 are ignored.
            Dim overGjObjs As GraphicsBlock() = GraphicOperation.GetLineOverGraphy(tempObj, objSolid)
            If overGjObjs Is Nothing Then Continue For
            For Each overGj As GraphicsBlock In overGjObjs
                If overGj.CalcLen < 35 Then Continue For
                Dim forBegPt As PointDouble = Nothing
                Dim forEndPt As PointDouble = Nothing
                overGj.GetBegEndPoint(forBegPt, forEndPt)
                ' GetOrderFjPt takes tempBegPt with the piece's two ends before the start and end
                ' sides are handled separately below.
                GetOrderFjPt(tempBegPt, forBegPt, forEndPt)

                Dim begXYZ As XYZ = GraphicOperation.PointDoubleToXYZ(forBegPt, tempZ)
                Dim endXYZ As XYZ = GraphicOperation.PointDoubleToXYZ(forEndPt, tempZ)
                Dim dirXYZ As XYZ = endXYZ - begXYZ
                ' Points are collected from the start leg, through the start and end of the run,
                ' to the end leg, so the order of Add calls fixes the bar's shape.
                Dim tempList As New List(Of XYZ)()
                Dim tempBottomLen As String = ""
                Dim GjText As String = ""
                '***********************************************
                '先处理起始点
                Dim tempGirList As List(Of GirderInfoClass) = Nothing
                Dim firstGirIndex As Integer = 0
                ' Start side: looks for girders at forBegPt and records the index of the one
                ' found.
                GetAnchorGirderInfo(forBegPt, isoDic, tempGirList, firstGirIndex)
                If tempGirList IsNot Nothing AndAlso tempGirList.Count <> 0 Then
                    Dim maxGirInfo As GirderInfoClass = GetTheMaxWidthGirder(tempGirList)
                    ' Steps back by the widest girder's width and finds its far intersection. With
                    ' none, this piece is skipped entirely.
                    Dim maxGirBegPt As XYZ = ThreeDCalcClass.GetExpendPt(begXYZ, -dirXYZ, maxGirInfo.width)
                    Dim maxGirEndPt As XYZ = GetTheFarIntersectXyz(endXYZ, maxGirBegPt, maxGirInfo)
                    If ThreeDCalcClass.IsXYZDblNothing(maxGirEndPt) = True Then
                        Continue For
                    End If
                    Dim girLen As Double = Math.Round(ThreeDCalcClass.CalcDistance(begXYZ, maxGirEndPt))
                    ' The cover is scaled by how far the far face lies relative to the girder
                    ' width. Example: girLen 250, width 250 and ptbbhc 20 give 20, leaving
                    ' girSurLen 230.
                    Dim girAnchorLen As Double = Math.Round(girLen / maxGirInfo.width * ptbbhc)
                    '代表不是远端钢筋 
                    '需要分两段，一段是锚固，一段是搭在梯梁上面 
                    Dim GjTextSS As String = ""
                    Dim mgValueSS As Double = 0
                    ' A girder on the near edge gets bent anchorage (弯锚) from mgText; any other
                    ' girder gets straight anchorage (直锚).
                    If firstGirIndex = nearPtIndex Then
                        CalcMgValue(mgText, rbInfo.zj, rbInfo.lb, _
                                CStr(girLen), CStr(girAnchorLen), CStr(stairLand.Height), mgValueSS, GjTextSS)
                        GjTextSS = "下方筋:梯板标高" & GjTextSS & "="
                        GjText = "弯锚"
                    Else
                        CalcMgValue("直锚", rbInfo.zj, rbInfo.lb, _
                                CStr(girLen), CStr(girAnchorLen), CStr(stairLand.Height), mgValueSS, GjTextSS)
                        GjText = "直锚"
                    End If
                    '开始计算搭在梯梁上部
                    Dim girSurLen As Double = girLen - girAnchorLen
                    '代表能弯锚且不需要直段搭梯梁
                    If mgValueSS > girSurLen Then
                        Dim newGirSegEndPt As XYZ = ThreeDCalcClass.GetExpendPt(begXYZ, -dirXYZ, girSurLen / 304.8)
                        Dim headLine As Double = mgValueSS - girSurLen
                        If headLine > 25 Then
                            If (isAddHook = True AndAlso headLine >= 4.5 * rbInfo.zj) OrElse (isAddHook = False AndAlso headLine >= 3 * rbInfo.zj) Then
                                '代表需要两段
                                Dim newHeadEndPt As XYZ = ThreeDCalcClass.GetExpendPt(newGirSegEndPt, direcPt, headLine / 304.8)
                                ' At the start the turned leg is added before the girder point, so
                                ' the list runs from the leg tip inward.
                                tempList.Add(newHeadEndPt)

                                tempBottomLen = GjTextSS & "1374"
                            Else
                                tempBottomLen = girSurLen & "1374"
                            End If
                        Else
                            tempBottomLen = girSurLen & "1374"
                        End If
                        tempList.Add(newGirSegEndPt)
                    Else
                        ' The anchorage fits over the girder, so the bar only extends straight by
                        ' mgValueSS with no turned leg.
                        Dim newHeadEndPt As XYZ = ThreeDCalcClass.GetExpendPt(begXYZ, -dirXYZ, mgValueSS / 304.8)
                        tempList.Add(newHeadEndPt)
                        tempBottomLen = GjTextSS & "1374"
                    End If
                Else
                    ' Without a girder, an end lying on the slab outline is pulled inward by
                    ' ptbbhc.
                    If GraphicsMathLib.OverlayClass.IsOnObjPath(objSolid, forBegPt) Then
                        begXYZ = ThreeDCalcClass.GetExpendPt(begXYZ, dirXYZ, ptbbhc / 304.8)
                    End If
                    '代表直锚
                    If isTowardsUp = False Then
                        '代表彻通梯板筋
                        Dim tempThroughMgValue As Double = value
                        Dim tempThroughStr As String = upAndDown
                        Dim tempThroughEndPt As XYZ = ThreeDCalcClass.GetExpendPt(begXYZ, direcPt, tempThroughMgValue / 304.8)
                        tempList.Add(tempThroughEndPt)
                        tempBottomLen = tempThroughStr & "1374"
                        GjText = "彻通"
                    End If
                    tempList.Add(begXYZ)
                End If
                Dim tempTopLen As String = ""
                Dim frontMgText As String = ""
                Dim girInfoList As List(Of GirderInfoClass) = Nothing
                Dim secondGirIndex As Integer = 0
                ' End side mirrors the start side, using farPtIndex and extending forward along
                ' dirXYZ.
                GetAnchorGirderInfo(forEndPt, isoDic, girInfoList, secondGirIndex)
                If girInfoList IsNot Nothing AndAlso girInfoList.Count <> 0 Then
                    Dim maxGirInfo As GirderInfoClass = GetTheMaxWidthGirder(girInfoList)
                    '找到最大宽度的梯梁延长去找最远的梯梁
                    Dim maxGirBegPt As XYZ = ThreeDCalcClass.GetExpendPt(endXYZ, dirXYZ, maxGirInfo.width)
                    Dim maxGirEndPt As XYZ = GetTheFarIntersectXyz(begXYZ, maxGirBegPt, maxGirInfo)
                    If ThreeDCalcClass.IsXYZDblNothing(maxGirEndPt) = True Then
                        Continue For
                    End If
                    Dim girLen As Double = Math.Round(ThreeDCalcClass.CalcDistance(endXYZ, maxGirEndPt))
                    Dim girAnchorLen As Double = Math.Round(girLen / maxGirInfo.width * ptbbhc)
                    '代表不是远端钢筋 
                    '需要分两段，一段是锚固，一段是搭在梯梁上面
                    Dim GjTextSS As String = ""
                    Dim mgValueSS As Double = 0
                    If secondGirIndex = farPtIndex Then
                        CalcMgValue(mgText, rbInfo.zj, rbInfo.lb, _
                                    CStr(girLen), CStr(girAnchorLen), CStr(stairLand.Height), mgValueSS, GjTextSS)
                        GjTextSS = "下方筋:梯板标高" & GjTextSS & "="
                        frontMgText = "弯锚"
                    Else
                        CalcMgValue("直锚", rbInfo.zj, rbInfo.lb, _
                                    CStr(girLen), CStr(girAnchorLen), CStr(stairLand.Height), mgValueSS, GjTextSS)
                        frontMgText = "直锚"
                    End If

                    '开始计算搭在梯梁上部
                    Dim girSurLen As Double = girLen - girAnchorLen
                    '如果可弯锚且不需要搭
                    If mgValueSS > girSurLen Then
                        Dim newGirSegEndPt As XYZ = ThreeDCalcClass.GetExpendPt(endXYZ, dirXYZ, girSurLen / 304.8)
                        Dim headLine As Double = mgValueSS - girSurLen
                        ' Here the girder point is added before the turned leg, which keeps the
                        ' list ordered from start to end.
                        tempList.Add(newGirSegEndPt)
                        If headLine > 25 Then
                            If (isAddHook = True AndAlso headLine >= 4.5 * rbInfo.zj) OrElse (isAddHook = False AndAlso headLine >= 3 * rbInfo.zj) Then
                                Dim newHeadEndPt As XYZ = ThreeDCalcClass.GetExpendPt(newGirSegEndPt, direcPt, headLine / 304.8)
                                tempList.Add(newHeadEndPt)
                                tempTopLen = "1374" & GjTextSS
                            Else
                                tempTopLen = "1374" & girSurLen
                            End If
                        Else
                            tempTopLen = "1374" & girSurLen
                        End If
                    Else
                        Dim newHeadEndPt As XYZ = ThreeDCalcClass.GetExpendPt(endXYZ, dirXYZ, mgValueSS / 304.8)
                        tempList.Add(newHeadEndPt)
                        tempTopLen = "1374" & GjTextSS
                    End If
                Else
                    ' The end is pulled in by cover before being added, so the through leg starts
                    ' from the adjusted point.
                    If GraphicsMathLib.OverlayClass.IsOnObjPath(objSolid, forEndPt) Then
                        endXYZ = ThreeDCalcClass.GetExpendPt(endXYZ, -dirXYZ, ptbbhc / 304.8)
                    End If
                    tempList.Add(endXYZ)
                    '代表直锚
                    If isTowardsUp = False Then
                        '代表彻通梯板筋
                        Dim tempThroughMgValue As Double = value
                        Dim tempThroughStr As String = upAndDown
                        Dim tempThroughEndPt As XYZ = ThreeDCalcClass.GetExpendPt(endXYZ, direcPt, tempThroughMgValue / 304.8)
                        tempList.Add(tempThroughEndPt)
                        tempTopLen = "1374" & tempThroughStr
                        frontMgText = "彻通"
                    End If
                End If


                ' bottomDistance is measured between the possibly cover-adjusted ends. Runs under
                ' 30 create no bar.
                Dim bottomDistance As Double = Math.Round(ThreeDCalcClass.CalcDistance(begXYZ, endXYZ))
                If bottomDistance >= 30 Then
                    ' The label strings are joined with fixed literal separators that are passed
                    ' through unchanged.
                    Dim bottomText As String = tempBottomLen & bottomDistance & tempTopLen
                    Dim vertText As String = GjText & "12332" & frontMgText
                    Dim newGjName As String = name & gjName
                    ' The computed pitch sceneRedis is handed on with the point list, along with
                    ' hookType for both ends.
                    CalcNewRebar(gjxx, newGjName, gjName, rbInfo.zj, rbInfo.lb, ClassName, ClassName, rbInfo.djType, tempList, _
                           bottomText, vertText, rbInfo.barType, 1, "", sceneRedis, Nothing, isAddHook, "三维", "三维", _
                               RebarStyle.Standard, hookType, hookType, isTowardsUp, Nothing, True)
                End If
                '找起始梯梁和结束梯梁的信息
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns True when a horizontal line between the two plan points meets the solid at least
    ''' once. The points are converted from mm to feet, but tempZ is used as given, so it must
    ''' already be in feet.
    ''' </summary>
    Private Function IsCrossGirderSolid(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal tempZ As Double, ByVal solid As Solid) As Boolean
        Dim tempPt1 As XYZ = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, tempZ)
        Dim tempPt2 As XYZ = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, tempZ)
        Dim tempLine As Curve = Line.CreateBound(tempPt1, tempPt2)
        Dim tempIntsectList As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(tempLine, solid)
        If tempIntsectList Is Nothing OrElse tempIntsectList.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region
End Class
