' Computes the over-height volume of one wall for the current count item and writes it into
' calcResult as a formula string and a numeric result. It only acts when the calculation mode is
' not "实体计算". It gathers the intersecting element sets that the rule list arrArule enables into a
' WallInterElem. It then either hands off to the segmented routine CalcSTWallSplitCGVol, or
' measures the portion above the threshold in one of two ways: with closed-form length × height ×
' thickness arithmetic for plain rectangular walls, or by intersecting Revit solids. Deduction ids
' gathered in col3DCheckID are passed to GetDedectionsCheckContent on every path that ends in this
' method.
Imports CPTCalc
Imports Autodesk.Revit.DB
Imports CadLib
Imports Valbetor.Cio
Imports Valbetor.DataSourcesOfDB
Imports ElevationLib.MemoryProperDataClass
Imports Valbetor.KeyList
Imports ComponentLib
Imports CommonLib.CadLib
Imports CommonLib.Func

Imports ValbetorLib
Imports Func

Imports RevitLib.RevitVersionClass
Imports RevitLib
Imports Valbetor.XMLOperate
Imports Valbetor.传入参数_从食堂系统.传入参数_从食堂系统
Imports Valbetor.Classes.ClassOperate

Namespace Global.WeltaTec
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '计算（需要填充时调用）
    Private Sub CalcTWallCGVol(wallLen As Double, curSolid As Solid, tempHeight As Double, zcHeight As Double, arrRule As ArrayList,
                               colTWall1 As Collection, colGirder1 As Collection, colGirder2 As Collection, colFloor1 As Collection,
                               colFloor2 As Collection, girderHeight As Double, colGirderBoard3DCheckId As Collection,
                               onlyGirderHeight As Double, colGirder3DCheckId As Collection, rfqGirderVol As Double,
                               isHaveGirder As Boolean, subArea As Double, doorWindowArea As Double, doorFormu As String,
                               holeformula As String, windowsFormu As String, mlcFormula As String, colMCD3DCheckId As Collection,
                               colMCDCG3DCheckId As Collection, isVolUltra As Boolean, VolCGCondition As Double, mbHoleCondition As Double,
                               CGVolMethod As CalcMethod, CGAddFloorMethod As CalcMethod, cgSplitMethod As CalcMethod, ByRef calcResult As CalcResult,
                               countItem As String, characteristic As String)
        ' The whole calculation runs only for modes other than "实体计算"; in that mode the method
        ' returns without touching calcResult.
        If CGVolMethod.mode <> "实体计算" Then
            '20220407，0001762: 2022-03-23 （优化需求）超高超补内容，超高120 提示错误 
            If PubModule.curCalcRuleName.Contains("超高超补") Then
                ' Both parameters are ByVal, so these resets affect only this call: with
                ' VolCGCondition at 0 the rectangular formulas below use the full tempHeight
                ' instead of only the part above the threshold.
                isVolUltra = False
                VolCGCondition = 0
            End If
            ' Collects every element set that must be subtracted from this wall; which members get
            ' filled depends only on which rule keys arrRule contains.
            Dim interElem As New WallInterElem
            Dim colKPole1 As Collection = Nothing
            Dim colQPole1 As Collection = Nothing
            ' Per-type deduction volumes in mm³, filled only on the rectangular, no-intersection
            ' path and used by the closed-form formula near the end.
            Dim volYZZ As Double = 0.0
            Dim volYZL As Double
            Dim volYZQ As Double = 0.0
            Dim volYZNEQ As Double = 0.0
            Dim volYZB As Double = 0.0
            Dim subPoleVol As Double = 0.0
            Dim subArea1 As Double = 0.0
            Dim interHJDVol As Double = 0.0 '孔洞
            Dim colTwallID As Collection = Nothing
            Dim colGirderID As Collection = Nothing
            Dim colGirderID1 As Collection = Nothing
            ' haveGirder and haveFloor decide which board/girder thickness is taken off tempHeight
            ' before the threshold test.
            Dim haveGirder As Boolean = False
            Dim subBoardPly As Double = 0
            Dim girderFomu As String = ""
            Dim colFloorId1 As Collection = Nothing
            Dim colFloorId2 As Collection = Nothing
            Dim haveFloor As Boolean = False
            Dim colMC1 As Collection = Nothing
            Dim colHole1 As Collection = Nothing
            Dim isHaveMC As Boolean = False
            Dim isHaveHole As Boolean = False
            Dim subDoorWindowArea As Double = 0.0
            ' Becomes True when any filtered intersection set, or either RFQ list, is non-empty; a
            ' True value forces the solid-intersection path even for rectangular walls.
            Dim isHaveElem As Boolean = False
            ' Keys are the id strings, so an id added from several sources is stored only once.
            Dim col3DCheckID As New Collection '20170620 记录3D扣减的线
            ' These three flags record which girder rule key matched; they are passed on to the
            ' thickness and intersection helpers so each rule can be handled on its own terms.
            Dim isSubGirder As Boolean = False
            Dim onlyGirderRfqHave As Boolean = False
            Dim onlyGirderRfqHave2 As Boolean = False
            '获取相交构件信息
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
                ' Sets filtered through FilterIntersectElement against curEle raise isHaveElem
                ' when they return anything; sets assigned directly (poles, holes, walls, girders,
                ' boards) do not.
                If arrRule.Contains(KeyStr.构件内装修名称) Then
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not interElem.colInterZM Is Nothing AndAlso interElem.colInterZM.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.构件内吸顶) Then
                    interElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    If Not interElem.colInterXG Is Nothing AndAlso interElem.colInterXG.Count > 0 Then isHaveElem = True
                End If
                '20161229 添加v2.2.0.0的扣减雨篷的需求
                If arrRule.Contains(KeyStr.构件内是否扣减柱) Then
                    ' colKPole1 and colQPole1 stay Nothing unless their rule key is present, so
                    ' the merge into colInterPole below draws only on the enabled pole kinds.
                    colKPole1 = colKPole
                    interElem.listInterRFQPole = colRFQPole
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减构造柱) Then
                    colQPole1 = colQPole
                End If
                '组合按立墙规则扣减的所有柱子对象
                AddTwoCollection(colKPole1, colQPole1, interElem.colInterPole)
                ' Assigned as-is without an intersection filter, so it does not set isHaveElem.
                If arrRule.Contains(KeyStr.构件内是否扣减孔洞) Then
                    interElem.colInterHJD = colHJD
                End If
                ' colTwallID keeps the module-level wall set for the later length and intersection
                ' calls, while colInterTWall takes the set passed in.
                If arrRule.Contains(KeyStr.外墙是否扣减墙) Then
                    interElem.colInterTWall = colTWall1
                    colTwallID = colTwall  '20161106 记录按此规则需要扣减的外墙，给生成构件用
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减门联窗) Then
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then isHaveElem = True
                End If
                ' Either of the two keys triggers the same intersection filter on colDLJC.
                If arrRule.Contains(KeyStr.长圆形墙是否扣减洞口R3面及往外0_1米内的附加面积) OrElse arrRule.Contains(KeyStr.长圆形墙是否扣减空圈R3面300范围外的附加体积) Then
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减集水井) Then
                    interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If Not interElem.colInterJSJ Is Nothing AndAlso interElem.colInterJSJ.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.柱子内是否扣减插筋) Then
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.构件内与混凝土是否分别计算) OrElse arrRule.Contains(KeyStr.构件内是否计算含筋率) Then
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减钻孔) Then
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not interElem.colInterZD Is Nothing AndAlso interElem.colInterZD.Count > 0 Then isHaveElem = True
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减水box较) Then
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then isHaveElem = True
                End If
                ' Three different keys load the same girder collections; they differ only in which
                ' flag (isSubGirder, onlyGirderRfqHave, onlyGirderRfqHave2) they set.
                If arrRule.Contains(KeyStr.墙是否扣减梁) Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    colGirderID = colGirder1
                    colGirderID1 = colGirder2
                    isSubGirder = True
                End If
                If arrRule.Contains(KeyStr.外墙是否扣减梁_内计算) OrElse arrRule.Contains(KeyStr.外墙是否扣减梁_按墙面积外计算) Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    colGirderID = colGirder1
                    colGirderID1 = colGirder2
                    onlyGirderRfqHave = True
                End If
                If arrRule.Contains(KeyStr.混凝土墙是否扣减梁) Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    colGirderID = colGirder1
                    colGirderID1 = colGirder2
                    onlyGirderRfqHave2 = True
                End If
                ' Enabling board deduction also sets haveFloor, which decides how subBoardPly is
                ' chosen below.
                If arrRule.Contains(KeyStr.墙是否扣减填充墙中的板) Then
                    interElem.colInterBoard = colFloor
                    colFloorId1 = colFloor1
                    colFloorId2 = colFloor2
                    haveFloor = True
                End If
                ' The door/window and hole flags both feed the merge into colInterMCD and the
                ' opening-area choice further down.
                If arrRule.Contains(KeyStr.墙是否扣减门窗洞口) OrElse arrRule.Contains(KeyStr.墙是否扣减孔洞) Then
                    colMC1 = colMC
                    isHaveMC = True
                End If
                If arrRule.Contains(KeyStr.误差范围内扣减孔洞) OrElse arrRule.Contains(KeyStr.墙是否扣减孔洞) Then
                    colHole1 = colHole
                    isHaveHole = True
                End If
                '组合门窗洞口和孔洞对象集合
                AddTwoCollection(colMC1, colHole1, interElem.colInterMCD)
                If arrRule.Contains(KeyStr.构件内是否扣减圆柱) Then
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减栏杆) Then
                    interElem.colInterYZL = colYZL
                End If
                '外墙外边线装饰线
                If arrRule.Contains(KeyStr.外墙是否扣减砖外墙边线) Then
                    ' Both edge-line sets are copied into the same colInterYZQ collection, so
                    ' enabling both keys deducts their union.
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(KeyStr.外墙是否扣减砖外墙内边线) Then
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(KeyStr.构件内是否扣减板) Then
                    interElem.colInterYZB = colYZB
                End If
                If arrRule.Contains(KeyStr.构件是否扣减混凝土墙L托板) Then
                    interElem.colInterYZYTB = colYZYTB
                    '求L托板
                    If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then isHaveElem = True
                End If
                '求墙中扣减
                If arrRule.Contains(KeyStr.构件是否扣减砖墙中圈梁挑砖) Then
                    interElem.colInterYZKTB = colYZKTB
                    If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then isHaveElem = True
                End If
                '求混凝土墙中扣减
                If arrRule.Contains(KeyStr.构件是否扣减混凝土墙中暗梁或圈梁挑砖) Then
                    interElem.colInterYZLT = colYZLT
                    If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then isHaveElem = True
                End If
                ' When openings are deducted, colInterMCD is assigned colMCD directly, and the
                ' opening area and 3D-check ids come from either the over-height set or the normal
                ' set.
                If isHaveMC OrElse isHaveHole Then
                    interElem.colInterMCD = colMCD
                    ' isVolUltra picks doorWindowArea and colMCDCG3DCheckId; otherwise subArea and
                    ' colMCD3DCheckId are used.
                    If isVolUltra Then
                        subDoorWindowArea = doorWindowArea
                        ' Collection.Contains looks up by key, and the key is curId.ToString(), so
                        ' repeated ids are skipped.
                        For Each curId As Integer In colMCDCG3DCheckId
                            If col3DCheckID.Contains(curId) = False Then
                                col3DCheckID.Add(curId, curId.ToString(), Nothing, Nothing)
                            End If
                        Next
                    Else
                        subDoorWindowArea = subArea
                        For Each curId As Integer In colMCD3DCheckId
                            If col3DCheckID.Contains(curId) = False Then
                                col3DCheckID.Add(curId, curId.ToString(), Nothing, Nothing)
                            End If
                        Next
                    End If
                End If
            End If
            ' AndAlso binds tighter than OrElse, so this reads as (poles present) OrElse (girders
            ' present); either non-empty RFQ list routes the wall to the solid path.
            If Not interElem.listInterRFQPole Is Nothing AndAlso interElem.listInterRFQPole.Count > 0 OrElse
               Not interElem.listInterRFQGirder Is Nothing AndAlso interElem.listInterRFQGirder.Count > 0 Then isHaveElem = True
            ' Any of the three girder rules counts as having a girder.
            haveGirder = isSubGirder OrElse onlyGirderRfqHave OrElse onlyGirderRfqHave2
            ' Girder plus board takes girderHeight, girder alone takes onlyGirderHeight, and board
            ' alone measures the board thickness from colFloor; with neither, subBoardPly stays 0.
            If haveGirder AndAlso haveFloor <> False Then
                subBoardPly = girderHeight
            ElseIf haveGirder Then
                subBoardPly = onlyGirderHeight
            ElseIf haveFloor Then
                '需要求出板的厚度（每一模板上部的厚度要单独算）
                colSubVolPole = New Collection
                subBoardPly = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, False, Nothing, Nothing, 0, colFloor, Nothing, New Collection, 0, Nothing)
            End If
            ' Early exit when the clear height does not exceed the threshold, e.g. tempHeight 3700
            ' − subBoardPly 120 = 3580 ≤ a threshold of 3600; the ids are recorded but calcResult
            ' gets no volume.
            If tempHeight - subBoardPly <= PubModule.CGCondition Then
                '添加：扣除超高有梁不构件
                GetDedectionsCheckContent(curEle, col3DCheckID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult) '2020-4-9，6216：【立面】需求——提取立面构件时调整测试出一些线，【图1】应该提取成图2这样
                Exit Sub
            End If

            ' The segmented mode delegates all remaining work, including the per-segment threshold
            ' handling, to CalcSTWallSplitCGVol.
            If CGVolMethod.mode = "是否分段不同高度进行超高计算" Then
                '墙是分段不同高度进行超高计算
                CalcSTWallSplitCGVol(wallLen, curSolid, zcHeight, isHaveElem, isSubGirder, onlyGirderRfqHave, onlyGirderRfqHave2, interElem, colTwallID, colGirderID, colGirderID1,
                                     colFloorId1, colFloorId2, mbHoleCondition, CGVolMethod, CGAddFloorMethod, cgSplitMethod, calcResult, countItem, characteristic)
                ' This path returns before the GetDedectionsCheckContent call at the end of the
                ' method.
                Exit Sub
            End If
            Dim interGirderVol As Double = 0.0 '梁
            Dim interBoardVol As Double = 0.0  '板
            Dim subVolPole1 As Double = 0.0
            ' volInfo is set only on the solid path; the later branches read it only when
            ' isRectWall is False or isHaveElem is True, and both conditions lead through that
            ' path.
            Dim volInfo As WallVolInfo = Nothing
            Dim InterRFQPoleVol As Double = 0.0  '按图形计算相交的分超高扣除柱体积
            Dim subLen As Double
            ' Rectangular walls with nothing filtered to intersect use the closed-form path; every
            ' other wall is handled as a Revit solid.
            If isRectWall AndAlso isHaveElem = False Then  '若相交构件有孔洞 则用原来的算法柱需要转换到原来的方式（2008-05-31）
                Dim colSubVolPoleId As Collection = Nothing
                Dim girderGraphy As GraphicsBlock() = Nothing
                colSubVolPole = New Collection
                GetTWallSubPoleAndYZVol(interElem.colInterYZL, interElem.colInterPole, interElem.colInterMCD,
                                        interElem.listInterRFQPole, interElem.colInterHJD, isVolUltra, girderGraphy, volYZL,
                                        subPoleVol, InterRFQPoleVol, interHJDVol, colSubVolPoleId, col3DCheckID, volYZQ,
                                        interElem.colInterYZQ, volYZB, interElem.colInterYZB, volYZNEQ, volYZZ, interElem.colInterYZZ)
                ' Returns the wall length to subtract and also fills subArea1, which is subtracted
                ' as a separate volume term.
                subLen = CalcSubLen(colTwallID, CurGraphy, isVolUltra, girderGraphy, colSubVolPoleId, Nothing, subArea1, col3DCheckID)
                '----求梁高度（全高 算梁体积）
                subBoardPly = GetWallAverGirderBoardPlyByEntity(curEle, isSubGirder, onlyGirderRfqHave, onlyGirderRfqHave2,
                                                                isVolUltra, 1, colGirderID, interElem.listInterRFQGirder, rfqGirderVol,
                                                                colFloorId1, colSubVolPoleId, col3DCheckID, girderFomu)
                ' In the non-segmented mode (unless the rule name contains "超高超补") the solid is
                ' cut at zcDownHeight + CGCondition, converted from mm to Revit feet by dividing
                ' by 304.8; e.g. 0 + 3600 gives a plane at about 11.81 ft, and CutWithHalfSpace
                ' keeps the part on the +Z side of it.
                Dim newCurSolid As Solid = curSolid
                If CGVolMethod.mode = "是否_不分段计算( 墙按照超高高度全部计算）" AndAlso PubModule.curCalcRuleName.Contains("超高超补") = False Then
                    Dim curPlane As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (Me.zcDownHeight + PubModule.CGCondition) / 304.8))
                    newCurSolid = BooleanOperationsUtils.CutWithHalfSpace(newCurSolid, curPlane)  '超高不足分段的墙或不分段的墙 1158
                End If
                ' Both girder and board volumes are cleared immediately before
                ' GetTQIntersectVolume receives them.
                interGirderVol = 0
                interBoardVol = 0
                ' On this path the intersection call only adjusts interGirderVol, interBoardVol
                ' and col3DCheckID; the pole and other volumes came from GetTWallSubPoleAndYZVol.
                GetTQIntersectVolume(newCurSolid, isSubGirder, onlyGirderRfqHave, onlyGirderRfqHave2, interElem.colInterPole, interElem.listInterRFQPole,
                                               colTwallID, colGirderID, interElem.listInterRFQGirder, rfqGirderVol, colFloorId1, colGirderID1, colFloorId2,
                                               Nothing, interGirderVol, interBoardVol, 0, col3DCheckID, countItem)
            Else
                ' Same half-space cut as the rectangular branch, so subVolPole1 holds only the
                ' over-height part of the solid in that mode.
                Dim newCurSolid As Solid = curSolid
                If CGVolMethod.mode = "是否_不分段计算( 墙按照超高高度全部计算）" AndAlso PubModule.curCalcRuleName.Contains("超高超补") = False Then
                    Dim curPlane As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (Me.zcDownHeight + PubModule.CGCondition) / 304.8))
                    newCurSolid = BooleanOperationsUtils.CutWithHalfSpace(newCurSolid, curPlane)  '超高不足分段的墙或不分段的墙 1158
                End If
                '算偏差问题
                If newCurSolid Is Nothing Then
                    subVolPole1 = 0
                Else
                    ' Solid.Volume is in cubic feet; multiplying by 0.3048³ gives m³, e.g. 10 ft³
                    ' ≈ 0.283 m³.
                    subVolPole1 = newCurSolid.Volume * 0.3048 * 0.3048 * 0.3048
                End If
                '非矩形墙，墙现在是一个实体，只需要计算出的实体与要检查的构件集的相交体积。
                volInfo = CType(Me.GetTQIntersectVolume(newCurSolid, isSubGirder, onlyGirderRfqHave, onlyGirderRfqHave2, interElem, col3DCheckID, countItem), WallVolInfo)
            End If
            '20211016 超高四项抽栏显示不了，结论计算过程确实没有， 问题：大平台超高四项抽栏（计算规则需要平台按照墙扣减，识别到洞口，超高四项抽栏计算工况改为”不分段计算“）计算过程显示有问题
            '添加：：日期：2022-12-31,BUG号：0003050，（优化需求）关于真实世界，超高四项抽栏台阶提示实体计算组合有误（墙按单元后，计算结果只有高度超过3600的部分提栏）
            '添加：日期：2023-1-3,BUG号：0003065，实体方式，墙内含有栏杆，超高计算类型：四项抽栏、不分段计算，超高计算结果与含有栏杆的数据做拆分计算时的结果不一样 
            If zcHeight > PubModule.CGCondition Then
                ' A volume is produced only when zcHeight exceeds the threshold; otherwise
                ' calcResult keeps no volume and only the check ids are recorded at the end.
                Dim addFloor As Integer = 0
                ' addFloor is read after GetAddfloor, and the layer count is added to the remark
                ' and characteristic only when ZJCCondition is positive; if it is not, addFloor
                ' stays 0.
                If PubModule.ZJCCondition > 0 Then '20200213测试四项抽栏问题，显示的附加层数不是从1开始的  20201116是否增加参数“附加层底差90“
                    calcResult.remark &= GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloorMethod.mode, addFloor) & "m超高。"
                    calcResult.characteristic = characteristic & "，附加层" & addFloor & "个"
                End If
                ' Non-rectangular walls subtract the intersection volumes (mm³, divided by 10⁹)
                ' from the gross solid volume, which is already in m³.
                If isRectWall = False Then
                    calcResult.formula = "(" & CTDbl(subVolPole1) & ")mm*" & CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZNEQVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interZDVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.InterRFQPoleVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interHJDVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.InterRFQGirderVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interMCDVol / 1000 / 1000 / 1000)

                    ' Only the parenthesised sum is divided by 1000³, so the units match
                    ' subVolPole1; e.g. 1.2 m³ − 150,000,000 mm³ = 1.05 m³.
                    calcResult.result = subVolPole1 - (volInfo.interYZZVol + volInfo.interYZLVol + volInfo.interYZQVol + volInfo.interYZNEQVol + volInfo.interYZBVol +
                                                       volInfo.interYZYTBVol + volInfo.interYZKTBVol + volInfo.interYZLTVol + volInfo.interXGVol +
                                                       volInfo.interZDVol + volInfo.interZMVol + volInfo.interPoleVol + volInfo.InterRFQPoleVol + volInfo.interMTJVol + volInfo.interJSJVol + volInfo.interJCLVol +
                                                       volInfo.interSBJCVol + volInfo.interTXJCVol + volInfo.interDLJCVol + volInfo.interHJDVol +
                                                       volInfo.interTWallVol + volInfo.interGirderVol + volInfo.InterRFQGirderVol + volInfo.interBoardVol + volInfo.interMCDVol) / 1000 / 1000 / 1000
                ElseIf (isHaveElem) Then
                    '平台按构件内是否扣减构件
                    calcResult.formula = "(" & CTDbl(wallLen / 1000) & "+" & CTDbl(tempHeight / 1000) & "-" & CTDbl(VolCGCondition / 1000) & "+" & CTDbl(ply / 1000) & ")mm*" & CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZNEQVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interZDVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.InterRFQPoleVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interHJDVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.InterRFQGirderVol / 1000 / 1000 / 1000) _
                                         & "+" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) & "+" & CTDbl(volInfo.interMCDVol / 1000 / 1000 / 1000)
                    ' Rectangular walls that still went through the solid path use length × height
                    ' above VolCGCondition × ply minus the solid intersections, e.g. 6000 × (4500
                    ' − 3600) × 200 = 1.08×10⁹ mm³ = 1.08 m³ before deductions.
                    calcResult.result = (wallLen * (tempHeight - VolCGCondition) * ply _
                                         - (volInfo.interYZZVol + volInfo.interYZLVol + volInfo.interYZQVol + volInfo.interYZNEQVol + volInfo.interYZBVol +
                                            volInfo.interYZYTBVol + volInfo.interYZKTBVol + volInfo.interYZLTVol + volInfo.interXGVol + volInfo.interZDVol +
                                            volInfo.interZMVol + volInfo.interPoleVol + volInfo.interMTJVol + volInfo.interJSJVol + volInfo.interJCLVol + volInfo.InterRFQPoleVol +
                                            volInfo.interHJDVol + volInfo.interTWallVol + volInfo.interGirderVol +
                                            volInfo.interSBJCVol + volInfo.interTXJCVol + volInfo.interDLJCVol + volInfo.InterRFQGirderVol + volInfo.interBoardVol + volInfo.interMCDVol)) _
                                         / 1000 / 1000 / 1000
                Else
                    ' The displayed formula lists the same terms as the result below, with each
                    ' value converted to metres or m³ for display.
                    calcResult.formula = "(" & CTDbl(wallLen / 1000) _
                                                                           & "-" & CTDbl(subLen / 1000) _
                                                                           & ")mm*(" & CTDbl(tempHeight / 1000) & girderFomu _
                                                                           & "-" & CTDbl(VolCGCondition / 1000) & "+" & CTDbl(subDoorWindowArea / 1000 / 1000) _
                                                                           & "+" & CTDbl(ply / 1000) & ")mm*" _
                                                                           & CTDbl(volYZZ / 1000 / 1000 / 1000) & "+" & CTDbl(volYZL / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(volYZQ / 1000 / 1000 / 1000) & "+" & CTDbl(volYZNEQ / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(volYZB / 1000 / 1000 / 1000) _
                                                                             & "+" & CTDbl(subPoleVol / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(InterRFQPoleVol / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(interHJDVol / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(rfqGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(subArea1 / 1000 / 1000 / 1000) _
                                                                            & "+" & CTDbl(interGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(interBoardVol / 1000 / 1000 / 1000)

                    ' Net height subtracts both subBoardPly and VolCGCondition, and the opening
                    ' area is removed before multiplying by ply; e.g. (6000 − 0) × (4500 − 120 −
                    ' 3600) × 200 = 936,000,000 mm³ = 0.936 m³ before the volume deductions.
                    calcResult.result = (((wallLen - subLen) _
                                          * (tempHeight - subBoardPly - VolCGCondition) _
                                          - subDoorWindowArea) * ply _
                                          - volYZZ - volYZL - volYZQ - volYZNEQ - volYZB _
                                          - subPoleVol - InterRFQPoleVol - interHJDVol - rfqGirderVol - subArea1 - interGirderVol - interBoardVol) _
                                          / 1000 / 1000 / 1000
                End If
                ' In the non-segmented mode the one-layer volume is multiplied by the layer count,
                ' e.g. 0.936 × 2 = 1.872 m³; with addFloor 0 the result becomes 0 and is cleared
                ' just below.
                If cgSplitMethod.mode = "是否_不分段计算( 墙按照超高高度全部计算）" Then
                    calcResult.formula = "(" & calcResult.formula & ")*" & addFloor
                    calcResult.result *= addFloor
                End If
                ' A non-positive result is stored as 0 with an empty formula, but the deduction
                ' ids are still recorded before returning.
                If calcResult.result <= 0 Then
                    calcResult.formula = ""
                    calcResult.result = 0
                    GetDedectionsCheckContent(curEle, col3DCheckID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                    Exit Sub
                End If
            End If
            ' Reached both when a positive volume was stored and when zcHeight did not exceed the
            ' threshold, so the deduction ids are recorded either way.
            GetDedectionsCheckContent(curEle, col3DCheckID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        End If
    End Sub
End Class
End Namespace
