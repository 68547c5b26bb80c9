' Computes one wall's volume in cubic metres and a readable formula string, both stored in
' calcResult, then records which intersecting elements were checked. The rule list arrRule decides
' which kinds of neighbouring elements are gathered into a WallInterElem and which flags steer the
' girder and board handling. For a rectangular wall with no solid-based intersections, the volume
' is length times height times thickness, reduced by a subtracted length, a subtracted height, an
' opening area and separately computed volumes. Otherwise it comes from the wall's Revit solid, or
' from the gross box, minus each intersection volume returned in a WallVolInfo. Every path adds
' element ids to colCheckId, which is handed to GetDedectionsCheckContent at the end.
Imports CptLib
Imports BaseControl
Imports ElevationLib
Imports CadLib
Imports Autodesk.Revit.DB

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '墙厚
    '墙高
    '相交的沟墙
    '相交的岩槽墙
    '相交的岩槽帽
    '相交的岩槽墙缺口
    '相交的岩槽沟
    '相交的矩形立柱
    '相交的异形立柱
    '相交的楼板
    '相交的隔墙
    '相交的梁

    Private Sub CalcTWallVol(ByVal wallLen As Double, ByVal curSolid As Solid, ByVal arrRule As ArrayList,
                             ByVal colTWall1 As Collection, ByVal colGirder1 As Collection, ByVal colGirder2 As Collection,
                             ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal girderHeight As Double,
                             ByVal colGirderBoard3DCheckId As Collection, ByVal onlyGirderHeight As Double, ByVal colGirder3DCheckId As Collection, ByVal rfqGirderVol As Double,
                             ByVal subArea As Double, ByVal doorFormula As String, ByVal holeFormula As String, ByVal windowsFormula As String,
                             ByVal bayFormula As String, ByVal mlcFormula As String, ByVal colMCD3DCheckId As Collection, ByVal isHaveGirder As Boolean,
                             ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Collects every intersecting element set chosen by the rules; the same object is later
        ' passed whole to GetTQIntersectVolume and GetTQIntersectVolume1.
        Dim interElems As New WallInterElem
        ' Stays False unless some gathered set is non-empty. For a rectangular wall it chooses the
        ' length-times-height path (False) or the solid intersection path (True).
        Dim isHaveInter As Boolean '是否有要处理的相交扣减构件
        ' These locals stay Nothing when their rule is absent, so later callees receive Nothing
        ' for a deduction that is not enabled.
        Dim colInterKPole As Collection = Nothing
        Dim colInterQPole As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterGirder As Collection = Nothing
        Dim colInterGirder2 As Collection = Nothing
        Dim colInterBoard As Collection = Nothing
        Dim colInterBoard2 As Collection = Nothing
        Dim colInterMC As Collection = Nothing
        Dim colInterHole As Collection = Nothing
        ' Set by the wall or hole secondary-structure rules. Either one makes the opening area and
        ' opening formulas count in the rectangular paths.
        Dim isDedMC As Boolean = False
        Dim isDedHole As Boolean = False
        ' Height subtracted from the wall height in the no-intersection path; it stays 0 when that
        ' path is not taken.
        Dim subHeight As Double = 0
        ' param1 through param6 default to empty text, so a disabled deduction adds nothing to the
        ' concatenated formula.
        Dim param1 As String = ""
        Dim doorDedArea As Double = 0
        Dim param2 As String = String.Empty
        Dim param3 As String = String.Empty
        Dim param4 As String = String.Empty
        Dim param5 As String = String.Empty
        Dim param6 As String = String.Empty
        ' Ids are stored with their string form as key. Adding a key that is already present would
        ' make Collection.Add throw, so every add below checks Contains first.
        Dim colCheckId As New Collection
        ' These three flags are set independently by three girder rules. Several can be True at
        ' once, and all are forwarded to the height and intersection-volume calls.
        Dim isNotFillLower As Boolean = False
        Dim isNotFillUpper As Boolean = False
        Dim isNotFillUpperAndLower As Boolean = False

        '与外墙相交的扣减构件
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' A null or empty arrRule skips all gathering, so interElems stays empty, isHaveInter
            ' stays False and only the plain box or solid volume is computed. Each rule string
            ' comes from GetSpecialString, and its presence in arrRule enables one deduction
            ' category.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 约束条件)) Then
                ' Kinds fetched through FilterIntersectElement are first filtered against
                ' Me.curEle. They set isHaveInter only when the filtered result is non-empty.
                interElems.colInterXG = FilterIntersectElement(Me.curEle, colXG, True)
                If interElems.colInterXG IsNot Nothing AndAlso interElems.colInterXG.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 镂空构件)) Then
                interElems.colInterZD = FilterIntersectElement(Me.curEle, colZD, True)
                If interElems.colInterZD IsNot Nothing AndAlso interElems.colInterZD.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 明梯井)) Then
                interElems.colInterMTJ = FilterIntersectElement(Me.curEle, colMtj, True)
                If interElems.colInterMTJ IsNot Nothing AndAlso interElems.colInterMTJ.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            ' The 集水坑 rule appears here and again on the TXJC check below, so it enables both
            ' colDLJC and colTXJC.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 地漏井)) OrElse arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 集水坑)) Then
                interElems.colInterDLJC = FilterIntersectElement(Me.curEle, colDLJC, True)
                If interElems.colInterDLJC IsNot Nothing AndAlso interElems.colInterDLJC.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 阶梯井)) Then
                interElems.colInterJSJ = FilterIntersectElement(Me.curEle, colJSJ, True)
                If interElems.colInterJSJ IsNot Nothing AndAlso interElems.colInterJSJ.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 积水井)) Then
                interElems.colInterJCL = FilterIntersectElement(Me.curEle, colJCL, True)
                If interElems.colInterJCL IsNot Nothing AndAlso interElems.colInterJCL.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 检修井)) OrElse arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 集水坑)) Then
                interElems.colInterTXJC = FilterIntersectElement(Me.curEle, colTXJC, True)
                If interElems.colInterTXJC IsNot Nothing AndAlso interElems.colInterTXJC.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 设备基础构件)) Then
                interElems.colInterSBJC = FilterIntersectElement(Me.curEle, colSBJC, True)
                If interElems.colInterSBJC IsNot Nothing AndAlso interElems.colInterSBJC.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 沟墙)) Then
                interElems.colInterZM = FilterIntersectElement(Me.curEle, colZM, True)
                If interElems.colInterZM IsNot Nothing AndAlso interElems.colInterZM.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            ' Pole sets are assigned whole, without filtering against curEle. The RFQ pole list is
            ' stored here and is tested separately after the rule loop.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 矩形)) Then
                colInterKPole = colKPole
                interElems.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 异形)) Then
                colInterQPole = colQPole
            End If
            ' Passes both pole collections, either of which may still be Nothing, along with
            ' interElems.colInterPole.
            AddTwoCollection(colInterKPole, colInterQPole, interElems.colInterPole)
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 孔洞)) Then
                '孔洞混凝土扣除墙的体积
                interElems.colInterHJD = colHJD
            End If

            ' interElems receives the colTWall1 argument, while the local colInterTWall receives
            ' the class field colTwall. The two are used by different callees.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 隔墙)) Then
                interElems.colInterTWall = colTWall1
                colInterTWall = colTwall
            End If
            ' This girder rule and the two below all load the same girder sources. They differ
            ' only in which of the three fill flags they raise.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 过梁模板区分内外)) Then
                interElems.colInterGirder = colGirder
                interElems.listInterRFQGirder = colRFQGirder
                colInterGirder = colGirder1
                colInterGirder2 = colGirder2
                isNotFillLower = True
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 梁)) OrElse arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 实心砖过梁工程量)) Then
                interElems.colInterGirder = colGirder
                interElems.listInterRFQGirder = colRFQGirder
                colInterGirder = colGirder1
                colInterGirder2 = colGirder2
                isNotFillUpper = True
            End If
            '外墙的梁模板扣除宽度
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 
                                                                     外墙梁模板扣除宽度)) Then
                interElems.colInterGirder = colGirder
                interElems.listInterRFQGirder = colRFQGirder
                colInterGirder = colGirder1
                colInterGirder2 = colGirder2
                isNotFillUpperAndLower = True
            End If
            ' The whole-floor set goes into interElems. The two floor arguments go to locals used
            ' by the height and intersection calls in the no-intersection path.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 楼板)) Then
                interElems.colInterBoard = colFloor
                colInterBoard = colFloor1
                colInterBoard2 = colFloor2
            End If
            '墙二次结构扣除
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 墙二次结构)) OrElse arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 墙预留洞)) Then
                colInterMC = colMC
                isDedMC = True
            End If
            '洞二次结构扣除
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 洞二次结构)) OrElse arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 墙预留洞)) Then
                colInterHole = colHole
                isDedHole = True
            End If
            ' Passes the wall and hole sets, either possibly Nothing, along with
            ' interElems.colInterMCD.
            AddTwoCollection(colInterMC, colInterHole, interElems.colInterMCD)

            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽墙)) Then
                interElems.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽帽)) Then
                interElems.colInterYZL = colYZL
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽墙缺口)) Then
                ' Both rock-groove gap rules write into the same interElems.colInterYZQ through
                ' CopyCollection, so with both rules present it is the target of two copies.
                CopyCollection(colYZQ, interElems.colInterYZQ)
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 欠岩槽墙缺口)) Then
                CopyCollection(colYZNEQ, interElems.colInterYZQ)
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽沟)) Then
                interElems.colInterYZB = colYZB
            End If
            ' These three groove sub-rules, unlike the other directly assigned sets, make a
            ' non-empty set force the solid intersection path.
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽沟_岩石特殊处理)) Then
                interElems.colInterYZYTB = colYZYTB
                If interElems.colInterYZYTB IsNot Nothing AndAlso interElems.colInterYZYTB.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽沟_卡特彼勒特殊处理)) Then
                interElems.colInterYZKTB = colYZKTB
                If interElems.colInterYZKTB IsNot Nothing AndAlso interElems.colInterYZKTB.Count > 0 Then
                    isHaveInter = True
                End If
            End If
            If arrRule.Contains(GlobleVariableGroup.GetSpecialString(GlobleVariableGroup.MngType.CalcSpecialString, 岩槽沟_铝箔特殊处理)) Then
                '岩槽沟_铝箔特殊处理
                interElems.colInterYZLT = colYZLT
                If interElems.colInterYZLT IsNot Nothing AndAlso interElems.colInterYZLT.Count > 0 Then
                    isHaveInter = True
                End If
            End If
        End If
        ' A non-empty RFQ pole or RFQ girder list always forces the solid path, even when arrRule
        ' produced nothing else.
        If (interElems.listInterRFQPole IsNot Nothing AndAlso interElems.listInterRFQPole.Count > 0) OrElse (interElems.listInterRFQGirder IsNot Nothing AndAlso interElems.listInterRFQGirder.Count > 0) Then
            isHaveInter = True
        End If
        ' Walls that are not rectangular always use the Revit solid's own volume, whatever
        ' isHaveInter says.
        If Me.isRectWall Then
            Dim InterHJD As Collection '外墙上的孔洞
            Dim outWalls As GraphicsBlock()   '外墙的块集合
            Dim girdIdRelIdVol As Double
            Dim outWallLen As Double = 0
            Dim subTwallRelVol As Double
            Dim interYZBVol As Double
            Dim interYZQVol As Double
            Dim topPoleRelVol As Double
            Dim botPoleRelVol As Double
            Dim cenPoleRelVol As Double
            Dim tWallIdRelIdVol As Double
            Dim subTwallLen As Double
            Dim intersectSolid As Solid
            Dim interGirderVol As Double
            Dim interBoardVol As Double
            Dim wallVolInfo As WallVolInfo
            If Not isHaveInter Then
                InterHJD = Nothing
                outWalls = Nothing
                girdIdRelIdVol = 0
                ' Reset here so pole volumes from an earlier wall do not carry into this one.
                colSubVolPole = New Collection
                ' Runs before CalcSubLen and GetWallAverGirderBoardPlyByEntity, which receive the
                ' outWalls, InterHJD and colCheckId passed through it. Its numeric outputs are
                ' each subtracted in the result below.
                GetTWallSubPoleAndYZVol(interElems.colInterYZL, interElems.colInterPole, interElems.colInterMCD, interElems.listInterRFQPole, interElems.colInterHJD, False, outWalls, outWallLen, topPoleRelVol, botPoleRelVol, cenPoleRelVol, InterHJD, colCheckId, subTwallRelVol, interElems.colInterYZQ, interYZQVol, interElems.colInterYZB, interYZBVol, girdIdRelIdVol, interElems.colInterYZZ)
                ' The returned length is taken off wallLen. For example, wallLen 5000 with 200
                ' here leaves 4800.
                subTwallLen = CalcSubLen(colInterTWall, CurGraphy, False, outWalls, InterHJD, Nothing, tWallIdRelIdVol, colCheckId)
                ' The returned height is taken off the wall height. param1 is appended to the
                ' formula text right after the height.
                subHeight = GetWallAverGirderBoardPlyByEntity(curEle, isNotFillLower, isNotFillUpper, isNotFillUpperAndLower, False, 1, colInterGirder, interElems.listInterRFQGirder, rfqGirderVol, colInterBoard, InterHJD, colCheckId, param1)
                If isDedMC OrElse isDedHole Then
                    ' Merges the opening check ids into colCheckId, skipping ids already present
                    ' so Collection.Add never meets a duplicate key.
                    For Each aCheckId As Integer In colMCD3DCheckId
                        If Not colCheckId.Contains(aCheckId) Then
                            colCheckId.Add(aCheckId, aCheckId.ToString())
                        End If
                    Next
                    ' The opening area is subtracted from the length-times-height face before
                    ' multiplying by thickness. It stays 0 when no secondary-structure rule is
                    ' present.
                    doorDedArea = subArea
                    param2 = doorFormula
                    param3 = holeFormula
                    param4 = windowsFormula
                    param5 = bayFormula
                    param6 = mlcFormula
                End If

                ' Both intersection calls below run on the same solid. The first supplies
                ' interGirderVol and interBoardVol, and the second returns a WallVolInfo.
                intersectSolid = curSolid
                GetTQIntersectVolume(intersectSolid, isNotFillLower, isNotFillUpper, isNotFillUpperAndLower, interElems.colInterPole, interElems.listInterRFQPole, colInterTWall, colInterGirder, interElems.listInterRFQGirder, rfqGirderVol, colInterBoard, colInterGirder2, colInterBoard2, Nothing, interGirderVol, interBoardVol, 0, colCheckId, countItem)
                wallVolInfo = GetTQIntersectVolume1(intersectSolid, isNotFillLower, isNotFillUpper, isNotFillUpperAndLower, interElems, colCheckId, countItem)
                ' Only the cross-wall volume from the second call is used, folded into
                ' tWallIdRelIdVol before both the formula and the result.
                tWallIdRelIdVol += wallVolInfo.interTWallVol
                ' Lengths are divided by 1000 for display and volumes by 1000 three times. The
                ' code keeps lengths in millimetres and shows metres and cubic metres.
                calcResult.formula = "墙体积=墙长*墙高*墙宽-凹槽口体积-矩形凹槽口体积-异形凹槽口体积-孔洞混凝土体积-过梁体积-圈梁体积-与隔墙相交体积,其中墙长=" + CTDbl(wallLen / 1000.0R) + "-" + CTDbl(subTwallLen / 1000.0R) + ")*(" + CTDbl(height / 1000.0R) + param1 _
                    + s_DedectArea + param2 + s_DedectHole + param3 + s_DedectWindow + param4 + s_DedctBay + param5 + s_DedectMlc + param6 + s_ByWallThick + CTDbl(ply / 1000.0R) _
                    + "-岩槽墙相交体积" + CTDbl(girdIdRelIdVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽纵梁相交体积" + CTDbl(outWallLen / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽缺口相交体积" + CTDbl(subTwallRelVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽欠缺口相交体积" + CTDbl(interYZBVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽沟相交体积" + CTDbl(interYZQVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-50*50以下的孔洞相交体积" + CTDbl(topPoleRelVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-异形立柱相交体积" + CTDbl(botPoleRelVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-混凝土体积" + CTDbl(cenPoleRelVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-飘窗相交体积" + CTDbl(rfqGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-隔墙宽度超过墙厚的体积" + CTDbl(tWallIdRelIdVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-圈梁扣减体积" + CTDbl(interGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-楼板相交体积" + CTDbl(interBoardVol / 1000.0R / 1000.0R / 1000.0R)
                ' Example: wallLen 5000, subTwallLen 200, height 3000, subHeight 300, opening area
                ' 2,000,000, ply 200 gives (4800*2700 - 2,000,000)*200 = 2,192,000,000 mm³. Before
                ' the other subtractions that is 2.192 m³.
                calcResult.result = (((wallLen - subTwallLen) * (height - subHeight) - doorDedArea) * ply - girdIdRelIdVol - outWallLen - subTwallRelVol - interYZBVol - interYZQVol - topPoleRelVol - botPoleRelVol - cenPoleRelVol - rfqGirderVol - tWallIdRelIdVol - interGirderVol - interBoardVol) / 1000.0R / 1000.0R / 1000.0R
            Else
                '获取相交部分的体积
                Dim interSolid As Solid = curSolid
                ' This overload reads every set in interElems and returns one volume per category.
                ' Each volume is subtracted below.
                Dim interVolInfo As WallVolInfo = GetTQIntersectVolume(interSolid, isNotFillLower, isNotFillUpper, isNotFillUpperAndLower, interElems, colCheckId, countItem)
                ' Same id merge and opening-formula setup as in the no-intersection path, kept so
                ' the formula text lists the opening deductions.
                If isDedMC OrElse isDedHole Then
                    For Each aCheckId As Integer In colMCD3DCheckId
                        If Not colCheckId.Contains(aCheckId) Then
                            colCheckId.Add(aCheckId, aCheckId.ToString())
                        End If
                    Next
                    doorDedArea = subArea
                    param2 = doorFormula
                    param3 = holeFormula
                    param4 = windowsFormula
                    param5 = bayFormula
                    param6 = mlcFormula
                End If

                ' Shows the gross length and height in metres, followed by each category's
                ' intersection volume converted from cubic millimetres to cubic metres.
                calcResult.formula = "墙体积=墙长*墙高*墙宽-凹槽口体积-矩形凹槽口体积-异形凹槽口体积-孔洞混凝土体积-过梁体积-圈梁体积-与隔墙相交体积,其中墙长=" + CTDbl(wallLen / 1000.0R) + "*墙高" + CTDbl(height / 1000.0R) _
                    + s_DedectArea + param2 + s_DedectHole + param3 + s_DedectWindow + param4 + s_DedctBay + param5 + s_DedectMlc + param6 + s_ByWallThick + CTDbl(ply / 1000.0R) _
                    + "-岩槽墙相交体积" + CTDbl(interVolInfo.interYZZVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽纵梁相交体积" + CTDbl(interVolInfo.interYZLVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽缺口相交体积" + CTDbl(interVolInfo.interYZQVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽欠缺口相交体积" + CTDbl(interVolInfo.interYZNEQVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽沟相交体积" + CTDbl(interVolInfo.interYZBVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽沟_岩石相交体积" + CTDbl(interVolInfo.interYZYTBVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽沟_卡特相交体积" + CTDbl(interVolInfo.interYZKTBVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-岩槽沟_铝箔相交体积" + CTDbl(interVolInfo.interYZLTVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-洞相交体积" + CTDbl(interVolInfo.interXGVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-镂空孔洞相交体积" + CTDbl(interVolInfo.interZDVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-50*50以上的孔洞相交体积" + CTDbl(interVolInfo.interZMVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-50*50以下的孔洞相交体积" + CTDbl(interVolInfo.interPoleVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-异形立柱相交体积" + CTDbl(interVolInfo.InterRFQPoleVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-混凝土体积" + CTDbl(interVolInfo.interHJDVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-隔墙相交体积" + CTDbl(interVolInfo.interTWallVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-圈梁扣减体积" + CTDbl(interVolInfo.interGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-飘窗相交体积" + CTDbl(interVolInfo.InterRFQGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-楼板相交体积" + CTDbl(interVolInfo.interBoardVol / 1000.0R / 1000.0R / 1000.0R) _
                    + s_DedctWalmC + CTDbl(interVolInfo.interMCDVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-上半回填土扣减体积" + CTDbl(interVolInfo.interMTJVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-地漏井扣减体积" + CTDbl(interVolInfo.interJSJVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-阶梯井扣减体积" + CTDbl(interVolInfo.interJCLVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-积水井扣减体积" + CTDbl(interVolInfo.interSBJCVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-检修井扣减体积" + CTDbl(interVolInfo.interTXJCVol / 1000.0R / 1000.0R / 1000.0R) _
                    + "-集水坑扣减体积" + CTDbl(interVolInfo.interDLJCVol / 1000.0R / 1000.0R / 1000.0R)

                ' The gross box uses the full wallLen and height, with no subtracted length or
                ' height. All WallVolInfo volumes are summed and subtracted before the single
                ' conversion to cubic metres.
                calcResult.result = (wallLen * height * ply - (interVolInfo.interYZZVol + interVolInfo.interYZLVol + interVolInfo.interYZQVol + interVolInfo.interYZNEQVol + interVolInfo.interYZBVol + interVolInfo.interYZYTBVol + interVolInfo.interYZKTBVol + interVolInfo.interYZLTVol _
                                    + interVolInfo.interXGVol + interVolInfo.interZDVol + interVolInfo.interZMVol + interVolInfo.interPoleVol + interVolInfo.InterRFQPoleVol + interVolInfo.interHJDVol _
                                    + interVolInfo.interTWallVol + interVolInfo.interGirderVol + interVolInfo.InterRFQGirderVol + interVolInfo.interBoardVol + interVolInfo.interMCDVol _
                                    + interVolInfo.interMTJVol + interVolInfo.interJSJVol + interVolInfo.interJCLVol + interVolInfo.interSBJCVol + interVolInfo.interTXJCVol + interVolInfo.interDLJCVol)) / 1000.0R / 1000.0R / 1000.0R
            End If
        Else
            Dim intersectSolid As Solid = curSolid
            ' The Revit solid volume is in cubic feet, and multiplying by 0.3048 cubed gives cubic
            ' metres. For example, 10 ft³ gives about 0.2832 m³.
            Dim solidVol As Double = intersectSolid.Volume * 0.3048 * 0.3048 * 0.3048
            ' The flags and interElems are passed here even for non-rectangular walls, so the same
            ' rules still control which intersections are subtracted.
            Dim cursolidVolInfo As WallVolInfo = GetTQIntersectVolume(intersectSolid, isNotFillLower, isNotFillUpper, isNotFillUpperAndLower, interElems, colCheckId, countItem)
            calcResult.formula = "墙体积=墙固体体积" + CTDbl(solidVol) _
                + "-岩槽墙相交体积" + CTDbl(cursolidVolInfo.interYZZVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽纵梁相交体积" + CTDbl(cursolidVolInfo.interYZLVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-上半回填土扣减体积" + CTDbl(cursolidVolInfo.interMTJVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-地漏井扣减体积" + CTDbl(cursolidVolInfo.interJSJVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-阶梯井扣减体积" + CTDbl(cursolidVolInfo.interJCLVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-积水井扣减体积" + CTDbl(cursolidVolInfo.interSBJCVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-检修井扣减体积" + CTDbl(cursolidVolInfo.interTXJCVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-集水坑扣减体积" + CTDbl(cursolidVolInfo.interDLJCVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽缺口相交体积" + CTDbl(cursolidVolInfo.interYZQVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽欠缺口相交体积" + CTDbl(cursolidVolInfo.interYZNEQVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽沟相交体积" + CTDbl(cursolidVolInfo.interYZBVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽沟_岩石相交体积" + CTDbl(cursolidVolInfo.interYZYTBVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽沟_卡特相交体积" + CTDbl(cursolidVolInfo.interYZKTBVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-岩槽沟_铝箔相交体积" + CTDbl(cursolidVolInfo.interYZLTVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-洞相交体积" + CTDbl(cursolidVolInfo.interXGVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-镂空孔洞相交体积" + CTDbl(cursolidVolInfo.interZDVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-50*50以上的孔洞相交体积" + CTDbl(cursolidVolInfo.interZMVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-50*50以下的孔洞相交体积" + CTDbl(cursolidVolInfo.interPoleVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-异形立柱相交体积" + CTDbl(cursolidVolInfo.InterRFQPoleVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-混凝土体积" + CTDbl(cursolidVolInfo.interHJDVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-隔墙相交体积" + CTDbl(cursolidVolInfo.interTWallVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-圈梁扣减体积" + CTDbl(cursolidVolInfo.interGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-飘窗相交体积" + CTDbl(cursolidVolInfo.InterRFQGirderVol / 1000.0R / 1000.0R / 1000.0R) _
                + "-楼板相交体积" + CTDbl(cursolidVolInfo.interBoardVol / 1000.0R / 1000.0R / 1000.0R) _
                + s_DedctWalmC + CTDbl(cursolidVolInfo.interMCDVol / 1000.0R / 1000.0R / 1000.0R)
            ' solidVol is already in cubic metres, so only the summed intersection volumes, in
            ' cubic millimetres, are divided by 1000 three times before subtraction.
            calcResult.result = solidVol - (cursolidVolInfo.interYZZVol + cursolidVolInfo.interYZLVol + cursolidVolInfo.interMTJVol + cursolidVolInfo.interJSJVol + cursolidVolInfo.interJCLVol + cursolidVolInfo.interSBJCVol + cursolidVolInfo.interTXJCVol + cursolidVolInfo.interDLJCVol _
                               + cursolidVolInfo.interYZQVol + cursolidVolInfo.interYZNEQVol + cursolidVolInfo.interYZBVol + cursolidVolInfo.interYZYTBVol + cursolidVolInfo.interYZKTBVol + cursolidVolInfo.interYZLTVol + cursolidVolInfo.interXGVol _
                               + cursolidVolInfo.interZDVol + cursolidVolInfo.interZMVol + cursolidVolInfo.interPoleVol + cursolidVolInfo.InterRFQPoleVol + cursolidVolInfo.interHJDVol + cursolidVolInfo.interTWallVol + cursolidVolInfo.interGirderVol + cursolidVolInfo.InterRFQGirderVol + cursolidVolInfo.interBoardVol + cursolidVolInfo.interMCDVol) / 1000.0R / 1000.0R / 1000.0R
        End If
        ' Runs after every branch so that colCheckId holds all ids added by the rule gathering,
        ' the intersection calls and the opening merge.
        GetDedectionsCheckContent(Me.curEle, colCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
