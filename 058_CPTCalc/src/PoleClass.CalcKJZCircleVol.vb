' Computes the concrete volume of a circular column as a cylinder minus the parts taken by
' intersecting members, and writes both a readable formula string and the numeric result into
' calcResult. The rule list decides which candidate collections are loaded into a
' PoleVolInterElem. If any of them produces members, or the element is a generic model, a
' solid-based deduction through GetPoleSubVol is used. Otherwise a path trims the cross-section
' and height and subtracts volumes from GetPoleWallVolume. Every length is divided by 1000 per
' dimension before reporting, and both paths end in GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports CadLib.CadShape
Imports CadLib.Geometry
Imports CptLib.Structure
Imports CptLib.Common
Imports CptLib.Plant

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算砼圆柱体积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="zcHeight">杆件总长度，用于计算扣减电杆位置</param>
    ''' <param name="arrRule">工程量统计规则，用于判断哪些需要计算</param>
    ''' <param name="curXGAreaObj">需要扣减的线管，为Nothing不计算相交或者不扣减</param>
    ''' <param name="calcResult">计算结果，用于打印查看，如果为Nothing不打印，否则打印查看表达式及结果</param>
    ''' <param name="countItem">关联的统计项</param>
    ''' <remarks>不扣减K型底部的相交情况，因为估计情况比较少，耦合该项的计算的话，需要将所有的相交情况全部要计算进来，但是有的对象无所谓上下部分如屋面、窗帘盒要区分上下部分，感觉情况比较乱，暂时不需要该部分内容。当屋面作为独立实体的时候在对这部分进行处理。</remarks>
    Private Sub CalcKJZCircleVol(ByVal elem As Element, ByVal curSolid As Solid, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal curXGAreaObj As CadLib.GraphicsBlock, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' kjzObj gathers, rule by rule, the collections of members to deduct; it goes whole to
        ' GetPoleSubVol, or field by field to the helpers in the other branch.
        Dim kjzObj As New PoleVolInterElem
        ' Stays Nothing unless the conduit rule is present; it is only read by the branch without
        ' intersecting members.
        Dim disObj As CadLib.GraphicsBlock = Nothing '需要扣减的管道对象
        Dim xgSectionArea As Double = 0
        ' Decides the branch below: only some rules raise it, and only when their collection is
        ' non-empty (or, for conduits, when isNotStanderXG is set).
        Dim hasObj As Boolean = False
        Dim isCalc_IntersectWithXg As Boolean = False
        Dim colInterAreaElement As New Collection

        ' With a Nothing or empty rule list no collection is filled and hasObj stays False, so
        ' unless isGenericModel is set the plain-cylinder branch runs with zero deductions.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(RuleList.砼圆柱_扣减柱帽) Then
                ' FilterIntersectElement narrows the candidates to members meeting curEle, so
                ' hasObj reflects actual intersections rather than the mere presence of the rule.
                kjzObj.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not kjzObj.colInterZM Is Nothing AndAlso kjzObj.colInterZM.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减柱墩) Then
                kjzObj.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not kjzObj.colInterZD Is Nothing AndAlso kjzObj.colInterZD.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减楼板) Then
                ' Floors are assigned unfiltered and do not raise hasObj; in the other branch they
                ' feed GetPoleBoardAverPly, which shortens the effective height.
                kjzObj.colInterBoard = colFloor
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减线管) Then
                ' The flag is handed to GetPoleSubVol, and curXGAreaObj is kept for the
                ' cross-section deduction in the other branch.
                isCalc_IntersectWithXg = True
                disObj = curXGAreaObj
                kjzObj.colInterXG = FilterIntersectElement(curEle, colXG, True)
                ' A non-standard conduit forces the detailed branch even when no conduit
                ' intersects.
                If isNotStanderXG OrElse (Not kjzObj.colInterXG Is Nothing AndAlso kjzObj.colInterXG.Count > 0) Then hasObj = True '不是标准的GC线管也需要计算
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减母铜接) Then
                kjzObj.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not kjzObj.colInterMTJ Is Nothing AndAlso kjzObj.colInterMTJ.Count > 0 Then hasObj = True
            End If
            ' Either of the two rule values selects the same filtering, so having both does no
            ' extra work.
            If arrRule.Contains(RuleList.砼圆柱_扣减地笼接触) OrElse arrRule.Contains(RuleList.砼圆柱_扣减地笼接触1) Then
                kjzObj.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not kjzObj.colInterDLJC Is Nothing AndAlso kjzObj.colInterDLJC.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减集水井) Then
                kjzObj.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not kjzObj.colInterJSJ Is Nothing AndAlso kjzObj.colInterJSJ.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减集成联) Then
                kjzObj.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not kjzObj.colInterJCL Is Nothing AndAlso kjzObj.colInterJCL.Count > 0 Then hasObj = True
            End If
            ' As above, two rule values map to one filtered collection.
            If arrRule.Contains(RuleList.砼柱_扣减托臂接触) OrElse arrRule.Contains(RuleList.砼圆柱_扣减托臂接触) Then
                kjzObj.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not kjzObj.colInterTXJC Is Nothing AndAlso kjzObj.colInterTXJC.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减设备机座) Then
                kjzObj.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not kjzObj.colInterSBJC Is Nothing AndAlso kjzObj.colInterSBJC.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣除电杆) Then
                ' Assigned unfiltered and without raising hasObj, like the next three collections.
                kjzObj.colInterPole = colKQPole1
            End If
            '2021-11-10，扣减与杆件相交的所有构件的体积，包含K和节点连接的Y或者G模型
            If arrRule.Contains(RuleList.砼圆柱_扣减砖垛) Then
                kjzObj.colInterYZZ = colYZZ '遍历所有的与杆件定位符相交的的K模型
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减螺栓) Then
                kjzObj.colInterYZL = colYZL '遍历所有的与杆件定位符相交的的K模型
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减牵引) Then
                ' Unlike the neighbouring rules, this one and the next both target
                ' kjzObj.colInterYZQ through CopyCollection, so with both enabled that one
                ' collection receives items from colYZQ and from colYZNEQ.
                CopyCollection(colYZQ, kjzObj.colInterYZQ) '遍历所有的与杆件定位符相交的的K模型
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减拉线) Then
                CopyCollection(colYZNEQ, kjzObj.colInterYZQ) '遍历所有的与杆件定位符相交的的K模型
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减保护帽) Then
                kjzObj.colInterYZB = colYZB '遍历所有的与杆件定位符相交的的K模型
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减预埋板) Then
                ' These last three collections are assigned unfiltered but still raise hasObj
                ' whenever they are non-empty.
                kjzObj.colInterYZYTB = colYZYTB
                If Not kjzObj.colInterYZYTB Is Nothing AndAlso kjzObj.colInterYZYTB.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减砼拉线体) Then
                kjzObj.colInterYZKTB = colYZKTB
                If Not kjzObj.colInterYZKTB Is Nothing AndAlso kjzObj.colInterYZKTB.Count > 0 Then hasObj = True
            End If
            If arrRule.Contains(RuleList.砼圆柱_扣减避雷拉线体) Then
                kjzObj.colInterYZLT = colYZLT
                If Not kjzObj.colInterYZLT Is Nothing AndAlso kjzObj.colInterYZLT.Count > 0 Then hasObj = True
            End If
        End If
        ' Generic models always take the solid-based path, whatever the rules found.
        If hasObj OrElse isGenericModel Then
            ' Volumes from GetPoleSubVol are divided by 1000 three times below, the same
            ' conversion used for the cylinder, so they share its cubic units.
            Dim vol As PoleVolInfo = GetPoleSubVol(curSolid, isCalc_IntersectWithXg, kjzObj, colInterAreaElement, countItem)
            ' The formula is only text for display; result is computed separately on the next
            ' statement, so any term added or removed here must also change there.
            calcResult.formula = "柱帽:S=3.14*" & CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "*" & CTDbl(height / 1000) & "-" & CTDbl(vol.InterYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZLVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZQVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZNEQVol / 1000 / 1000 / 1000) & _
                    "-" & CTDbl(vol.InterYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZYTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZKTBVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterYZLTVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterXGVol / 1000 / 1000 / 1000) & _
                    "-" & CTDbl(vol.InterMTJVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterDLJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterZDVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterJSJVol / 1000 / 1000 / 1000) & _
                    "-" & CTDbl(vol.InterJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterTXJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterSBJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterZMVol / 1000 / 1000 / 1000) & _
                    "-" & CTDbl(vol.InterPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(vol.InterTWallVol / 1000 / 1000 / 1000) & "-与干煤棚房屋、上跨、地沟、地道、G钢梁相交部分体积：" & CTDbl(vol.InterGirderVol / 1000 / 1000 / 1000) & "-与干煤棚其它相交的G钢梁：" & _
                    CTDbl(vol.InterRFQGirderVol / 1000 / 1000 / 1000) & "-与板相交部分体积：" & CTDbl(vol.InterBoardVol / 1000 / 1000 / 1000) & "-马道段扣减部分体积：" & CTDbl(vol.InterMCDVol / 1000 / 1000 / 1000) & "-ql段体积：" & CTDbl(vol.InterQLVol / 1000 / 1000 / 1000)

            ' Example: radius 200 and height 3000 give 200*200*3.14*3000 = 376,800,000, which is
            ' 0.3768 after dividing by 1000 three times; the summed deductions, converted the same
            ' way, are then subtracted.
            calcResult.result = radius * radius * 3.14 * height / 1000 / 1000 / 1000 - (vol.InterYZZVol + vol.InterYZLVol + vol.InterYZQVol + vol.InterYZNEQVol + vol.InterYZBVol + vol.InterYZYTBVol + vol.InterYZKTBVol + vol.InterYZLTVol + vol.InterMTJVol + vol.InterDLJCVol +
                vol.InterZDVol + vol.InterJSJVol + vol.InterJCLVol + vol.InterTXJCVol + vol.InterSBJCVol + vol.InterZMVol + vol.InterPoleVol + vol.InterTWallVol + vol.InterGirderVol + vol.InterBoardVol + vol.InterMCDVol + vol.InterRFQGirderVol + vol.InterQLVol + vol.InterXGVol) / 1000 / 1000 / 1000
        Else
            ' Without intersecting members this branch deducts a conduit cross-section, a floor
            ' thickness and wall-style volumes instead of solid intersections.
            Dim colGvInfo As New List(Of CptLib.OverObjClass)
            Dim disObjInfo As CptLib.OverObjClass
            ' The conduit is wrapped with the upper and lower heights and the element id so the
            ' helpers can place it along the column; its area reduces the cross-section.
            If Not disObj Is Nothing Then
                disObjInfo = New CptLib.OverObjClass With {
                    .obj = disObj,
                    .upHeight = upheight,
                    .downHeight = downHeight,
                    .id = curEle.Id.IntegerValue
                }
                colGvInfo.Add(disObjInfo)
                xgSectionArea = disObj.CalcArea()
            End If
            ' These accumulators start at zero and are read after GetPoleWallVolume, so they act
            ' as its outputs; a category the helper does not touch contributes nothing.
            Dim YZZVol As Double = 0
            Dim YZLVol As Double = 0
            Dim YZQVol As Double = 0
            Dim interZmVol As Double = 0
            Dim interTWallVol As Double = 0
            Dim interXGVol As Double = 0
            '遍历体积再求和，体积有重复
            Me.GetPoleWallVolume(Me.curEle, Me.CurGraphy, kjzObj.colInterYZZ, kjzObj.colInterYZL, kjzObj.colInterYZQ, kjzObj.colInterPole, kjzObj.colInterTWall, False, Nothing, colGvInfo, YZZVol, YZLVol, YZQVol, interXGVol, Nothing, colInterAreaElement, interTWallVol, kjzObj.colInterYZB, interZmVol)
            Dim interBoardVol As Double = 0
            ' The returned boardDelta is a length taken off the column height, not a volume.
            Dim boardDelta As Double = Me.GetPoleBoardAverPly(Me.curEle, Me.CurGraphy, kjzObj.colInterBoard, Nothing, Nothing, colGvInfo, False, _
                                                            PubModule.CGCondition, interBoardVol, Nothing, Nothing, Nothing, colInterAreaElement)
            ' As in the other branch, this text must be kept in step with the result expression by
            ' hand.
            calcResult.formula = "柱帽:S=3.14*" & CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "-与所有数组内的构件局部体积:" & CTDbl(xgSectionArea / 1000 / 1000) & "*" & CTDbl(height / 1000) & "-" & CTDbl(boardDelta / 1000) & _
                "-与干煤棚房屋、上跨、地沟、地道(代码切除)的体积:" & CTDbl(YZZVol / 1000 / 1000 / 1000) & _
                "-与干煤棚房屋、上跨、地沟、地道、G钢梁相交部分体积：" & CTDbl(YZLVol / 1000 / 1000 / 1000) & "-与干煤棚其它相交的G钢梁：" & CTDbl(YZQVol / 1000 / 1000 / 1000) & _
                "-与干煤棚脊瓦相交的G钢梁部分体积：" & CTDbl(interZmVol / 1000 / 1000 / 1000) & "-与电杆上T型墙相交部分体积：" & CTDbl(interTWallVol / 1000 / 1000 / 1000) & _
                "-" & CTDbl(interXGVol / 1000 / 1000 / 1000)
            ' Example: radius 200, conduit area 2000, height 3000, boardDelta 120:
            ' (125600-2000)*2880 = 355,968,000, i.e. 0.355968, from which the converted volumes
            ' are subtracted.
            calcResult.result = ((radius * radius * 3.14 - xgSectionArea) * (height - boardDelta) - interXGVol - YZZVol - YZLVol - interTWallVol - YZQVol - interZmVol) / 1000 / 1000 / 1000
        End If
        '打印内容
        GetDedectionsCheckContent(curEle, colInterAreaElement, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
