' Computes the quantity results for one circular wall column, curEle. It first reads the element's
' solids, their union solid, the union's faces and the radius, and builds one characteristic
' string shared by every result. It then walks the count-item names configured for the current
' type and fills two parallel collections keyed by count name: colRemark for the design side
' (zcHeight, the GetMethodValue modes, minCGCondition) and remarkHeight for the QD side
' (zcHeightQD, the GetMethodQDValue modes, CGCondition). When every input that matters is equal on
' both sides, one result is computed and added to both; otherwise each side is computed
' separately, and height-graded items loop over threshold/key pairs with a per-threshold cache.
' Element state such as curEle, zcHeight, zcHeightQD, isQDDERule and the neighbour collections is
' read from class members, not set here.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.BaseGraphy
Imports CPTCalc.GraphicsLayerName
Imports CptLib
Imports Autodesk.Revit.UI
Imports ElevationLib.MemoryProperDataClass
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 圆墙柱算法
    ''' </summary>
    ''' <param name="boardPly">单板厚度</param>
    ''' <param name="boardVol">单板体积</param>
    ''' <param name="boardArea">单板面积</param>
    ''' <remarks></remarks>
    Private Sub CalcQZCircle(ByVal boardPly As Double, ByVal boardVol As Double, ByVal boardArea As Double)
        '缓存过起拱线的体积
        Dim m_listSolid() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        '获取起拱形状
        Dim grayBlock As CadLib.GraphicsBlock = GetXGAreaObj(curEle)
        '获取材料体积
        Dim sdVolSum As Solid = Intersect.GetUnionSolid(m_listSolid)
        ' Faces of the union solid. Only the area-type calculations take them: CalcQZCircleArea,
        ' the CG area variants and CalcPoleCGModule/CalcPoleCGModule1.
        Dim faceArr As FaceArray = GetPoleMoudle(sdVolSum)
        ' Integer radius, divided by 1000 wherever it is shown or used in a formula. A slanted
        ' column takes the stored SlantedPoleRadius instead of measuring the element.
        Dim radius As Integer
        If Slanted Then
            radius = SlantedPoleRadius
        Else
            radius = GetPoleRadius(curEle, CurGraphy.CalcArea) '获取构件的半径
        End If

        Call CalcCoverLB(curEle, False)
        ' minCGCondition feeds the design-side calculations and CGCondition the QD side. Equality
        ' of the two is one of the tests for computing a single shared result.
        Dim minCGCondition As Double = 0
        Dim CGCondition As Double = 0
        Dim strCondition As String = CalCondition.LBSXGD
        ' Without the LBSXGD condition both bounds are set to the largest Integer value, so they
        ' stay equal and never by themselves force the split calculation.
        If floorParam.calcCondition.Contains(CalCondition.LBSXGD) = True Then
            Call GetConditionValue(strCondition, minCGCondition, CGCondition)
        Else
            minCGCondition = Integer.MaxValue
            CGCondition = Integer.MaxValue
        End If
        ' Both bounds are scaled by 1,000,000, e.g. 3.6 becomes 3,600,000. As Doubles,
        ' Integer.MaxValue times 1,000,000 (about 2.1E+15) does not overflow.
        minCGCondition = minCGCondition * 1000 * 1000
        CGCondition = CGCondition * 1000 * 1000
        '=============================获取栏江阳标注信息=============================
        Dim infoLJY As Collection = GetLJYParam(curEle, sdVolSum, colLJY)
        '=====================================================================
        Dim TQDCurrentTZ As Integer = -1
        Dim TQDIsStock As Integer = -1
        Dim TQDNewSpecs As String = String.Empty
        Dim StockSpecs As String = ""
        ' GetTQD is handed the -1 and empty defaults. Whatever these four values hold afterwards
        ' feeds AddTQDCharacteristic and AddTQDRemark, while TQDNewSpecs only decides isME.
        GetTQD(curEle, CalCondition.TQDZJ, TQDCurrentTZ, TQDIsStock, TQDNewSpecs, StockSpecs)
        Dim isME As Boolean = IsMs(TQDNewSpecs)
        Dim colCptName As Collection
        Dim colRemark As Collection
        ' Count-item names for the current type. Only names that GetAppliedCountItem also returns
        ' are processed in the loop.
        colCptName = GetClassnameCount(CurType)
        ' Keyed by count name. Entries added directly here are either one CalcResult or, for
        ' height-graded items, a Collection of CalcResults keyed by the label half of each pair.
        colRemark = New Collection

        '=====================
        Dim remarkHeight As New Collection
        ' Passed as the class argument to every GetUserDefineRule call.
        Dim curCptClass As String = CurType
        Dim resultNum As String = String.Empty

        Dim countItemCounts As Collection = GetAppliedCountItem()
        ' Design-side calculation methods. Their mode values are compared with the QD-side ones to
        ' decide whether one calculation can serve both collections.
        Dim mhdmcGJ As CalcMethod = GetMethodValue(CalCondition.MHDMC_GJ)          '非扣减项第一个工况
        Dim mhdmcGJYS As CalcMethod = GetMethodValue(CalCondition.MHDMC_GJYS)
        Dim mhdmcGCH As CalcMethod = GetMethodValue(CalCondition.MHDMC_GCH)
        Dim mhdmcSJH As CalcMethod = GetMethodValue(CalCondition.MHDMC_SJH)

        ' QD-side counterparts, used for resultQD whenever the two sides are computed separately.
        Dim qdmhdmcGJ As CalcMethod = GetMethodQDValue(CalCondition.MHDMC_GJ)          '非扣减项第一个工况
        Dim qdmhdmcGJYS As CalcMethod = GetMethodQDValue(CalCondition.MHDMC_GJYS)
        Dim qdmhdmcGCH As CalcMethod = GetMethodQDValue(CalCondition.MHDMC_GCH)
        Dim qdmhdmcSJH As CalcMethod = GetMethodQDValue(CalCondition.MHDMC_SJH)

        ' Characteristic text shared by every result of this element. It is built once, before the
        ' loop, so result and resultQD always start from the same text; it is also passed into the
        ' CG calculations.
        Dim tempCp As String = ""
        AddCharacteristic(curEle, tempCp)
        AddTQDCharacteristic(TQDCurrentTZ, TQDIsStock, isME, StockSpecs, tempCp)
        ' Structure width is read from the element's type, not from the instance.
        Dim ptyvl As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), BaseWall.Stru_Width, m_doc)
        AddCharacteristic(BaseWall.Stru_Width, ptyvl, tempCp)

        AddCharacteristic(BaseWall.LocationLine, JCXSWWQ, tempCp)          '定位线
        ' Circumference with pi taken as 3.14: radius 300 gives 300 × 3.14 × 2 / 1000 = 1.884. The
        ' same expression is reused as the preset result for the height-graded items.
        Dim Perimeter As Double = radius * 3.14 * 2 / 1000
        AddCharacteristic(Dimension.cZM, CTDbl(Perimeter), tempCp)      '柱的周长
        ' The shown height is the design-side zcHeight divided by 1000. zcHeightQD is not part of
        ' the characteristic.
        AddCharacteristic(Dimension.cHeight, CTDbl(zcHeight / 1000), tempCp)        '柱高
        '添加部位备注
        AddAnnotation(curEle, tempCp)

        ' Each name adds at most one entry under its own key to colRemark and one to remarkHeight.
        ' Collection.Add throws when a key already exists, so colCptName must not repeat a name.
        ' Names that match no case, or that leave by Continue For before any Add, leave both
        ' collections without that key.
        For Each strCptName As String In colCptName
            If countItemCounts.Contains(strCptName) = True Then
                ' Recreated for each name. It is passed only to GetDedectionsCheckContent and
                ' CalcPoleCGModule.
                Dim dedectRemark As New Collection
                ' In the single-value cases, result goes to colRemark and resultQD to remarkHeight
                ' when the sides are split. Both start with the same characteristic and the remark
                ' from GetRemark.
                Dim result As New CalcResult With {.characteristic = tempCp, .remark = GetRemark(curEle, curValue.cptClass, strCptName)}
                Dim resultQD As New CalcResult With {.characteristic = tempCp, .remark = GetRemark(curEle, curValue.cptClass, strCptName)}
                Select Case strCptName
                    Case Dimension.cPoleHeight                                  '高度
                        ' Uses the member height, not zcHeight, e.g. 3000 gives 3. The same result
                        ' is stored in both collections.
                        result.formula = CHEIGHT & CTDbl((height / 1000))
                        result.result = height / 1000
                        colRemark.Add(result, strCptName)
                        remarkHeight.Add(result, strCptName)
                    Case Dimension.cTDMJ                                  '墙柱的截面面积
                        result.formula = CTRadius & CTDbl((radius / 1000)) & CTMulRadius & CTDbl((radius / 1000)) & CircleAreaQZ
                        ' Circle area with pi as 3.14: radius 300 gives 300 × 300 × 3.14 /
                        ' 1,000,000 = 0.2826.
                        result.result = radius * radius * 3.14 / 1000 / 1000
                        colRemark.Add(result, strCptName)
                        remarkHeight.Add(result, strCptName)
                    Case Dimension.cSZTJ                                  '实体体积
                        Dim sumVol As Double = 0
                        ' Only solids whose graphics style is named MatRFQFText are summed. A
                        ' solid whose style element cannot be found is skipped.
                        For Each geo As Solid In m_listSolid
                            Dim objStyle As GraphicsStyle = m_doc.GetElement(geo.GraphicsStyleId)
                            If objStyle IsNot Nothing Then
                                If objStyle.Name = CalCondition.MatRFQFText Then
                                    ' Revit reports volume in cubic feet. Multiplying by 304.8³
                                    ' gives cubic millimetres, and the division by 1000³ below
                                    ' gives cubic metres, so 1 ft³ becomes about 0.0283.
                                    sumVol += geo.Volume * 304.8 * 304.8 * 304.8
                                End If
                            End If
                        Next
                        result.formula = CTDbl((sumVol / 1000 / 1000 / 1000))
                        result.result = sumVol / 1000 / 1000 / 1000
                        ' Deduction check content is attached to this result before it is stored.
                        Call GetDedectionsCheckContent(curEle, dedectRemark, CurType, strCptName, result)        '把所有扣减项的查看内容一并查出来
                        colRemark.Add(result, strCptName)
                        remarkHeight.Add(result, strCptName)
                    Case Dimension.mcDB                                     '扶墙龙骨
                        ' Skipped entirely when GetXGAreaObj returned no block. Otherwise the
                        ' value is the height divided by 1000.
                        If grayBlock Is Nothing Then Continue For
                        result.formula = CTDbl((height / 1000))
                        result.result = height / 1000
                        colRemark.Add(result, strCptName)
                        remarkHeight.Add(result, strCptName)
                    Case Dimension.mhdmcGJ
                        ' AddTQDRemark runs first, but both remarks are then set to volRemark, so
                        ' the final remark text comes from volRemark.
                        AddTQDRemark(TQDCurrentTZ, TQDIsStock, isME, StockSpecs, result, resultQD)
                        result.remark = volRemark
                        resultQD.remark = volRemark
                        ' Without isQDDERule this item is never added to either collection.
                        If (isQDDERule = False) Then Continue For
                        Dim strFirstCount As ArrayList = Nothing
                        Dim strSecondCount As ArrayList = Nothing
                        ' One shared calculation is enough only when a user rule exists and the
                        ' design and QD heights match; it is then stored under the same key in
                        ' both collections. Otherwise the design side uses zcHeight with
                        ' strFirstCount and the QD side uses zcHeightQD with strSecondCount.
                        If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD Then
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, grayBlock, result, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(result, strCptName)
                        Else
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, grayBlock, result, strCptName)
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeightQD, strSecondCount, grayBlock, resultQD, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(resultQD, strCptName)
                        End If
                    Case Dimension.mhdmcQDGJ
                        ' A non-empty template remark replaces the GetRemark text on both results,
                        ' with HW appended.
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            result.remark = templeteRemark & CalCondition.HW
                            resultQD.remark = templeteRemark & CalCondition.HW
                        End If
                        Dim beishu As Integer = upheight - zcDownHeight
                        ' These notes compare against PubModule.CGCondition, not the local scaled
                        ' CGCondition. Each side is tested with its own height, so only one remark
                        ' may get the note: zcHeight 4500, zcHeightQD 3000 and a bound of 3600
                        ' mark only result.
                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            result.remark += CalCondition.DQ & CTDbl(zcHeight) & CalCondition.DQ_GT
                        End If
                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            resultQD.remark += CalCondition.DQ & CTDbl(zcHeightQD) & CalCondition.DQ_GT
                        End If
                        If isQDDERule = False Then Continue For
                        Dim strFirstCount As ArrayList = Nothing
                        Dim strSecondCount As ArrayList = Nothing
                        ' Same shared-or-split rule as mhdmcGJ, computed with CalcQZCircleVol.
                        If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD Then
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, grayBlock, result, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(result, strCptName)
                        Else
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, grayBlock, result, strCptName)
                            CalcQZCircleVol(curEle, sdVolSum, radius, zcHeightQD, strSecondCount, grayBlock, resultQD, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(resultQD, strCptName)
                        End If
                    Case Dimension.mhdmcGCH
                        ' Remark and height-note handling is the same as for mhdmcQDGJ.
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            result.remark = templeteRemark & CalCondition.HW
                            resultQD.remark = templeteRemark & CalCondition.HW
                        End If
                        Dim beishu As Integer = upheight - zcDownHeight
                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            result.remark += CalCondition.DQ & CTDbl(zcHeight) & CalCondition.DQ_GT
                        End If
                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            resultQD.remark += CalCondition.DQ & CTDbl(zcHeightQD) & CalCondition.DQ_GT
                        End If
                        If isQDDERule = False Then Continue For
                        Dim strFirstCount As ArrayList = Nothing
                        Dim strSecondCount As ArrayList = Nothing
                        ' The area calculation also takes a bound, so the shared path additionally
                        ' requires minCGCondition = CGCondition. In the split path each side
                        ' passes its own bound.
                        If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD AndAlso minCGCondition = CGCondition Then
                            CalcQZCircleArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCGCondition, infoLJY, result, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(result, strCptName)
                        Else
                            CalcQZCircleArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCGCondition, infoLJY, result, strCptName)
                            CalcQZCircleArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, strSecondCount, CGCondition, infoLJY, resultQD, strCptName)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(resultQD, strCptName)
                        End If
                    Case Dimension.mhdmcSJH
                        If isQDDERule = False Then Continue For
                        Dim strFirstCount As ArrayList = Nothing
                        Dim strSecondCount As ArrayList = Nothing
                        ' Here the modes are passed in too, so the shared path needs equal GCH,
                        ' SJH and GJ modes on both sides. The split path pairs zcUpHeight or
                        ' zcUpHeightQD with the height it uses.
                        If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD AndAlso mhdmcGCH.mode = qdmhdmcGCH.mode AndAlso mhdmcSJH.mode = qdmhdmcSJH.mode AndAlso mhdmcGJ.mode = qdmhdmcGJ.mode AndAlso minCGCondition = CGCondition Then
                            CalcQZCircleCGArea(curEle, sdVolSum, faceArr, radius, zcHeight, zcUpHeight, strFirstCount, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, result, strCptName, tempCp)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(result, strCptName)
                        Else
                            CalcQZCircleCGArea(curEle, sdVolSum, faceArr, radius, zcHeight, zcUpHeight, strFirstCount, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, result, strCptName, tempCp)
                            CalcQZCircleCGArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, zcUpHeightQD, strSecondCount, qdmhdmcGCH, qdmhdmcSJH, qdmhdmcGJ, CGCondition, infoLJY, resultQD, strCptName, tempCp)
                            colRemark.Add(result, strCptName)
                            remarkHeight.Add(resultQD, strCptName)
                        End If
                    Case Dimension.mhdmcLJY
                        ' With no LJY rule in force and PubModule.CGCondition at 0, the item is
                        ' recorded once through AddResult without height grading.
                        If PubModule.curCalcRuleName.Contains(CalRuleNames.LJY) = False AndAlso PubModule.CGCondition = 0 Then
                            AddResult(colRemark, remarkHeight, result, strCptName)           '添加无计算条件结果
                            Continue For
                        End If
                        Dim remarkQDAcc As New Collection
                        ' remarkQDHeight is finally stored in colRemark and remarkQDAcc in
                        ' remarkHeight. Each is a Collection of results keyed by the label half of
                        ' a pair.
                        Dim remarkQDHeight As New Collection   '循环时计算按条件高差要求的图形工程量
                        If isQDDERule = True Then          '投规度额情况下处理，先投规则分类，再按条件分类，并且条件自定义和按自定义规则不一致时特殊处理
                            Dim strFirstCount As ArrayList = Nothing
                            Dim strSecondCount As ArrayList = Nothing
                            ' Same shared-path test as mhdmcSJH: a user rule, equal heights, equal
                            ' GCH/SJH/GJ modes and equal bounds.
                            If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD AndAlso mhdmcGCH.mode = qdmhdmcGCH.mode AndAlso mhdmcSJH.mode = qdmhdmcSJH.mode AndAlso mhdmcGJ.mode = qdmhdmcGJ.mode AndAlso minCGCondition = CGCondition Then
                                Dim listHeight As Collection = Nothing
                                Dim listHeightQD As Collection = Nothing
                                ' listHeight (design side) and listHeightQD (QD side) are flat
                                ' pair lists: an odd position holds a threshold, multiplied by
                                ' 1000 before use, and the next position the key for the graded
                                ' result. Both are read without a Nothing check, so this call must
                                ' fill them.
                                GetItemAddValue(CurType, strCptName, Dimension.cHeight, listHeight, listHeightQD)
                                ' In the shared path one cache serves both lists, because every
                                ' input that differs between the sides is equal here. A threshold
                                ' already computed for the design list is therefore reused for the
                                ' QD list.
                                Dim minAddedResult As New Collection                '缓存已经计算的结果，之前计算过就直接添加
                                If listHeight.Count > 0 Then
                                    ' Example: pairs {3.6, "A", 3.6, "B"} compute once with 3600
                                    ' for "A", and "B" receives a copy of the cached result.
                                    For i As Integer = 1 To listHeight.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeight(i))) = True Then
                                            ' Entries are stored and handed out as Copy results,
                                            ' not as the resultQD instance that the next
                                            ' calculation is passed again.
                                            resultQD = CType(minAddedResult.Item(listHeight(i)), CalcResult).Copy
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                        Else
                                            Dim minCheck As Double = listHeight(i) * 1000
                                            CalcQZCircleCGYSArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCheck, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, resultQD, strCptName, tempCp)
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                            minAddedResult.Add(resultQD.Copy, CStr(listHeight(i)))
                                        End If

                                    Next
                                End If
                                If listHeightQD.Count > 0 Then
                                    For i As Integer = 1 To listHeightQD.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeightQD(i))) = True Then
                                            ' The QD list is worked through the result variable
                                            ' and ends in remarkQDAcc, the mirror image of the
                                            ' design list.
                                            result = CType(minAddedResult.Item(listHeightQD(i)), CalcResult).Copy
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                        Else
                                            Dim minCheckQD As Double = listHeightQD(i) * 1000
                                            CalcQZCircleCGYSArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, strSecondCount, minCheckQD, qdmhdmcGCH, qdmhdmcSJH, qdmhdmcGJ, CGCondition, infoLJY, result, strCptName, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                            minAddedResult.Add(result.Copy, CStr(listHeightQD(i)))
                                        End If

                                    Next
                                End If
                                ' The graded collections, not single results, are stored under the
                                ' count name.
                                colRemark.Add(remarkQDHeight, strCptName)
                                remarkHeight.Add(remarkQDAcc, strCptName)
                            Else                                                    '设计条件以及实际计算条件与自定义条件不一致时
                                Dim listHeight As Collection = Nothing
                                Dim listHeightQD As Collection = Nothing
                                GetItemAddValue(CurType, strCptName, Dimension.cHeight, listHeight, listHeightQD)
                                ' In this path the two sides use different inputs, so the design
                                ' list and the QD list keep separate caches (minAddedResult and
                                ' maxAddResult). A design result is never handed to the QD side.
                                Dim minAddedResult As New Collection                    '缓存已经计算过的高度
                                If listHeight.Count > 0 Then
                                    For i As Integer = 1 To listHeight.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeight(i))) = True Then
                                            resultQD = CType(minAddedResult.Item(listHeight(i)), CalcResult).Copy
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                        Else
                                            Dim minCheck As Double = listHeight(i) * 1000
                                            CalcQZCircleCGYSArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCheck, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, resultQD, strCptName, tempCp)
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                            minAddedResult.Add(resultQD.Copy, CStr(listHeight(i)))

                                        End If

                                    Next
                                End If
                                Dim maxAddResult As New Collection
                                If listHeightQD.Count > 0 Then
                                    For i As Integer = 1 To listHeightQD.Count Step 2
                                        If maxAddResult.Contains(CStr(listHeightQD(i))) = True Then
                                            result = CType(maxAddResult.Item(listHeightQD(i)), CalcResult).Copy
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                        Else
                                            Dim minCheckQD As Double = listHeightQD(i) * 1000
                                            ' QD thresholds are computed with zcHeightQD,
                                            ' strSecondCount, the QD modes and CGCondition.
                                            CalcQZCircleCGYSArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, strSecondCount, minCheckQD, qdmhdmcGCH, qdmhdmcSJH, qdmhdmcGJ, CGCondition, infoLJY, result, strCptName, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                            maxAddResult.Add(result.Copy, CStr(listHeightQD(i)))
                                        End If

                                    Next
                                End If
                                colRemark.Add(remarkQDHeight, strCptName)
                                remarkHeight.Add(remarkQDAcc, strCptName)
                            End If
                        Else                                                '不支持投规额时的处理方式
                            ' Outside isQDDERule, a GCH mode of FQSXGD records the plain result
                            ' through AddResult and skips the grading.
                            If mhdmcGCH.mode = CalCondition.FQSXGD Then          '按条件范畴不考虑按工程量分类
                                AddResult(colRemark, remarkHeight, result, strCptName)           '添加无计算条件结果
                                Continue For
                            End If
                            Dim CGConditionQD As Double = 0
                            ' remarkQD (QD side) and remarkCur (design side) are the same kind of
                            ' flat threshold/key pair lists.
                            Dim remarkQD As Collection = GetQDAddValue(CurType, strCptName, Dimension.cHeight)
                            Dim CGConditionCur As Double = 0
                            Dim remarkCur As Collection = GetItemAddValue(CurType, strCptName, Dimension.cHeight)
                            ' strCounts names the kinds of neighbouring elements the user rule
                            ' counts. Only the kinds it lists are assigned into strResult; the
                            ' rest are not set here.
                            Dim strCounts As ArrayList = GetUserDefineRule(curCptClass, strCptName)
                            Dim strResult As New PoleAreaInterElem
                            Dim isLargeType As Boolean = False
                            Dim colinfoLJY As Collection = Nothing
                            If strCounts IsNot Nothing AndAlso strCounts.Count > 0 Then
                                If strCounts.Contains(CalCondition.ZM) = True Then
                                    ' ZM and ZD candidates are narrowed by FilterIntersectElement
                                    ' against curEle. Finding any of them sets isLargeType, which
                                    ' is passed to CalcPoleCGModule.
                                    strResult.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If strResult.colInterZM IsNot Nothing AndAlso strResult.colInterZM.Count > 0 Then
                                        isLargeType = True
                                    End If
                                End If
                                If strCounts.Contains(CalCondition.ZD) = True Then
                                    strResult.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If strResult.colInterZD IsNot Nothing AndAlso strResult.colInterZD.Count > 0 Then
                                        isLargeType = True
                                    End If
                                End If
                                ' The remaining kinds are passed as whole collections without
                                ' filtering.
                                If strCounts.Contains(CalCondition.Pole) = True Then
                                    strResult.colInterPole = colPole
                                    strResult.listInterRFQPole = colRFQPole
                                End If
                                If strCounts.Contains(CalCondition.Wall) = True Then
                                    strResult.colInterTWall = colTwall
                                End If
                                If strCounts.Contains(CalCondition.GR) = True Then
                                    strResult.colInterGirder = colGirder
                                    strResult.listInterRFQGirder = colRFQGirder
                                End If
                                If strCounts.Contains(CalCondition.BD) = True Then
                                    strResult.colInterBoard = colFloor
                                End If
                                If strCounts.Contains(CalCondition.TBDT) = True Then
                                    strResult.colInterStairsLanding = colStairsLanding
                                End If
                                If strCounts.Contains(CalCondition.JCL) = True Then
                                    strResult.colInterJCL = colJCL
                                End If
                                If strCounts.Contains(CalCondition.LJY) = True Then
                                    ' LJY marking info is passed on only when the rule lists LJY;
                                    ' otherwise colinfoLJY stays Nothing.
                                    colinfoLJY = infoLJY
                                    strResult.colInterLJY = colLJY

                                End If

                            End If

                            ' Per-threshold cache for the QD list. A threshold is cached only
                            ' after it passed the height test, so a failing threshold is retested
                            ' at each of its pairs and still adds nothing.
                            Dim qdAddedResult As New Collection
                            If remarkQD.Count > 0 Then
                                For i As Integer = 1 To remarkQD.Count Step 2
                                    If qdAddedResult.Contains(CStr(remarkQD(i))) = True Then
                                        result = CType(qdAddedResult.Item(remarkQD(i)), CalcResult).Copy
                                        remarkQDAcc.Add(result.Copy, CStr(remarkQD(i + 1)))
                                    Else
                                        ' The threshold is multiplied by 1000, and a pair is
                                        ' graded only when zcHeight exceeds it. A value of 3.6
                                        ' gives 3600, so zcHeight 4200 is graded and zcHeight 3000
                                        ' adds nothing for that key. The QD list is tested against
                                        ' zcHeight here as well.
                                        CGConditionQD = remarkQD(i) * 1000
                                        If zcHeight > CGConditionQD Then
                                            ' The formula and result are preset to the
                                            ' circumference before this result is handed to
                                            ' CalcPoleCGModule.
                                            result.formula = CTDia & CTDbl((radius / 1000)) & CircleLenQZ
                                            result.result = radius * 3.14 * 2 / 1000
                                            CalcPoleCGModule(curEle, sdVolSum, faceArr, True, isLargeType, CGConditionQD, minCGCondition, mhdmcSJH.mode, mhdmcGJ.mode, mhdmcGCH.mode, strResult, colinfoLJY, strCptName, result, dedectRemark, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(remarkQD(i + 1)))
                                            qdAddedResult.Add(result.Copy, CStr(remarkQD(i)))
                                        End If
                                    End If
                                Next
                            End If

                            ' The design list has no cache. Every pair above its threshold is
                            ' recomputed into resultQD and a copy goes into remarkQDHeight.
                            If remarkCur.Count > 0 Then
                                For i As Integer = 1 To remarkCur.Count Step 2
                                    CGConditionCur = remarkCur(i) * 1000
                                    If zcHeight > CGConditionCur Then

                                        resultQD.formula = CTDia & CTDbl((radius / 1000)) & CircleLenQZ
                                        resultQD.result = radius * 3.14 * 2 / 1000
                                        Call CalcPoleCGModule(curEle, sdVolSum, faceArr, True, isLargeType, CGConditionCur, minCGCondition, mhdmcSJH.mode, mhdmcGJ.mode, mhdmcGCH.mode, strResult, colinfoLJY, strCptName, resultQD, dedectRemark, tempCp)
                                        remarkQDHeight.Add(resultQD.Copy, CStr(remarkCur(i + 1)))
                                    End If

                                Next
                            End If
                            ' Both graded collections are handed to AddResult with the count name.
                            AddResult(colRemark, remarkHeight, remarkQDHeight, remarkQDAcc, strCptName)
                        End If
                    Case CalCondition.FQMHDMC
                        ' Same structure as mhdmcLJY. The isQDDERule path uses
                        ' CalcQZCircleCGYXArea, and the other path uses CalcPoleCGModule1, which
                        ' takes no deduction remark.
                        If PubModule.curCalcRuleName.Contains(CalRuleNames.LJY) = False AndAlso PubModule.CGCondition = 0 Then
                            AddResult(colRemark, remarkHeight, result, strCptName)           '添加无计算条件结果
                            Continue For
                        End If
                        Dim remarkQDAcc As New Collection
                        Dim remarkQDHeight As New Collection   '循环时计算按条件高差要求的图形工程量
                        If isQDDERule = True Then          '投规度额情况下处理，先投规则分类，再按条件分类，并且条件自定义和按自定义规则不一致时特殊处理
                            Dim strFirstCount As ArrayList = Nothing
                            Dim strSecondCount As ArrayList = Nothing
                            ' Shared path only when a user rule exists and heights, the GCH/SJH/GJ
                            ' modes and both bounds are all equal; one cache then serves both
                            ' lists.
                            If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD AndAlso mhdmcGCH.mode = qdmhdmcGCH.mode AndAlso mhdmcSJH.mode = qdmhdmcSJH.mode AndAlso mhdmcGJ.mode = qdmhdmcGJ.mode AndAlso minCGCondition = CGCondition Then
                                Dim listHeight As Collection = Nothing
                                Dim listHeightQD As Collection = Nothing
                                GetItemAddValue(CurType, strCptName, Dimension.cHeight, listHeight, listHeightQD)
                                Dim minAddedResult As New Collection                '缓存已经计算的结果，之前计算过就直接添加
                                If listHeight.Count > 0 Then
                                    For i As Integer = 1 To listHeight.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeight(i))) = True Then
                                            resultQD = CType(minAddedResult.Item(listHeight(i)), CalcResult).Copy
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                        Else
                                            Dim minCheck As Double = listHeight(i) * 1000
                                            ' Each new design-side threshold is computed once,
                                            ' stored in remarkQDHeight under its label, and cached
                                            ' under the threshold text.
                                            CalcQZCircleCGYXArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCheck, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, resultQD, strCptName, tempCp)
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                            minAddedResult.Add(resultQD.Copy, CStr(listHeight(i)))
                                        End If

                                    Next
                                End If
                                If listHeightQD.Count > 0 Then
                                    For i As Integer = 1 To listHeightQD.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeightQD(i))) = True Then
                                            ' A QD threshold already seen in either list is served
                                            ' from the shared cache.
                                            result = CType(minAddedResult.Item(listHeightQD(i)), CalcResult).Copy
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                        Else
                                            Dim minCheckQD As Double = listHeightQD(i) * 1000
                                            CalcQZCircleCGYXArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, strSecondCount, minCheckQD, qdmhdmcGCH, qdmhdmcSJH, qdmhdmcGJ, CGCondition, infoLJY, result, strCptName, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                            minAddedResult.Add(result.Copy, CStr(listHeightQD(i)))
                                        End If

                                    Next
                                End If
                                ' The graded collections are stored under the count name:
                                ' remarkQDHeight in colRemark, remarkQDAcc in remarkHeight.
                                colRemark.Add(remarkQDHeight, strCptName)

                                remarkHeight.Add(remarkQDAcc, strCptName)
                            Else                                                    '设计条件以及实际计算条件与自定义条件不一致时
                                Dim listHeight As Collection = Nothing
                                Dim listHeightQD As Collection = Nothing
                                GetItemAddValue(CurType, strCptName, Dimension.cHeight, listHeight, listHeightQD)
                                ' Split path: the inputs differ between sides, so each list gets
                                ' its own cache.
                                Dim minAddedResult As New Collection                    '缓存已经计算过的高度
                                If listHeight.Count > 0 Then
                                    For i As Integer = 1 To listHeight.Count Step 2
                                        If minAddedResult.Contains(CStr(listHeight(i))) = True Then
                                            resultQD = CType(minAddedResult.Item(listHeight(i)), CalcResult).Copy
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                        Else
                                            Dim minCheck As Double = listHeight(i) * 1000
                                            CalcQZCircleCGYXArea(curEle, sdVolSum, faceArr, radius, zcHeight, strFirstCount, minCheck, mhdmcGCH, mhdmcSJH, mhdmcGJ, minCGCondition, infoLJY, resultQD, strCptName, tempCp)
                                            remarkQDHeight.Add(resultQD.Copy, CStr(listHeight(i + 1)))
                                            minAddedResult.Add(resultQD.Copy, CStr(listHeight(i)))
                                        End If

                                    Next
                                End If
                                ' Separate cache for the QD list, so a design-side result is never
                                ' reused for it.
                                Dim maxAddResult As New Collection
                                If listHeightQD.Count > 0 Then
                                    For i As Integer = 1 To listHeightQD.Count Step 2
                                        If maxAddResult.Contains(CStr(listHeightQD(i))) = True Then
                                            result = CType(maxAddResult.Item(listHeightQD(i)), CalcResult).Copy
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                        Else
                                            Dim minCheckQD As Double = listHeightQD(i) * 1000
                                            CalcQZCircleCGYXArea(curEle, sdVolSum, faceArr, radius, zcHeightQD, strSecondCount, minCheckQD, qdmhdmcGCH, qdmhdmcSJH, qdmhdmcGJ, CGCondition, infoLJY, result, strCptName, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(listHeightQD(i + 1)))
                                            maxAddResult.Add(result.Copy, CStr(listHeightQD(i)))
                                        End If

                                    Next
                                End If
                                colRemark.Add(remarkQDHeight, strCptName)

                                remarkHeight.Add(remarkQDAcc, strCptName)
                            End If

                        Else                                                '不支持投规额时的处理方式
                            ' Outside isQDDERule, a GCH mode of FQSXGD records the plain result
                            ' and skips the grading.
                            If mhdmcGCH.mode = CalCondition.FQSXGD Then          '按条件范畴不考虑按工程量分类
                                AddResult(colRemark, remarkHeight, result, strCptName)           '添加无计算条件结果
                                Continue For
                            End If
                            Dim CGConditionQD As Double = 0                 '缓存方量的图形工程量条件
                            Dim remarkQD As Collection = GetQDAddValue(CurType, strCptName, Dimension.cHeight)
                            Dim CGConditionCur As Double = 0
                            Dim remarkCur As Collection = GetItemAddValue(CurType, strCptName, Dimension.cHeight)
                            Dim strCounts As ArrayList = GetUserDefineRule(curCptClass, strCptName)
                            Dim strResult As New PoleAreaInterElem
                            Dim isLargeType As Boolean = False
                            Dim colinfoLJY As Collection = Nothing
                            ' Neighbour kinds are collected exactly as in the mhdmcLJY branch; ZM
                            ' or ZD hits set isLargeType.
                            If strCounts IsNot Nothing AndAlso strCounts.Count > 0 Then
                                If strCounts.Contains(CalCondition.ZM) = True Then
                                    strResult.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If strResult.colInterZM IsNot Nothing AndAlso strResult.colInterZM.Count > 0 Then
                                        isLargeType = True
                                    End If
                                End If
                                If strCounts.Contains(CalCondition.ZD) = True Then
                                    strResult.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If strResult.colInterZD IsNot Nothing AndAlso strResult.colInterZD.Count > 0 Then
                                        isLargeType = True
                                    End If
                                End If
                                If strCounts.Contains(CalCondition.Pole) = True Then
                                    strResult.colInterPole = colPole
                                    strResult.listInterRFQPole = colRFQPole
                                End If
                                If strCounts.Contains(CalCondition.Wall) = True Then
                                    strResult.colInterTWall = colTwall
                                End If
                                If strCounts.Contains(CalCondition.GR) = True Then
                                    strResult.colInterGirder = colGirder
                                    strResult.listInterRFQGirder = colRFQGirder
                                End If
                                If strCounts.Contains(CalCondition.BD) = True Then
                                    strResult.colInterBoard = colFloor
                                End If
                                If strCounts.Contains(CalCondition.TBDT) = True Then
                                    strResult.colInterStairsLanding = colStairsLanding
                                End If
                                If strCounts.Contains(CalCondition.JCL) = True Then
                                    strResult.colInterJCL = colJCL
                                End If
                                If strCounts.Contains(CalCondition.LJY) = True Then
                                    colinfoLJY = infoLJY
                                    strResult.colInterLJY = colLJY

                                End If

                            End If

                            ' Per-threshold cache for the QD list. As in mhdmcLJY, a threshold is
                            ' cached only when it is computed.
                            Dim qdAddedResult As New Collection
                            If remarkQD.Count > 0 Then
                                For i As Integer = 1 To remarkQD.Count Step 2
                                    If qdAddedResult.Contains(CStr(remarkQD(i))) = True Then
                                        result = CType(qdAddedResult.Item(remarkQD(i)), CalcResult).Copy
                                        remarkQDAcc.Add(result.Copy, CStr(remarkQD(i + 1)))
                                    Else
                                        CGConditionQD = remarkQD(i) * 1000
                                        ' Unlike mhdmcLJY, the test compares zcHeight with
                                        ' PubModule.CGCondition, so grading does not depend on the
                                        ' pair's own threshold; that threshold only reaches
                                        ' CalcPoleCGModule1. With a bound of 3600, zcHeight 4200
                                        ' grades every pair and 3000 grades none.
                                        If zcHeight > PubModule.CGCondition Then
                                            result.formula = CTDia & CTDbl((radius / 1000)) & CircleLenQZ
                                            result.result = radius * 3.14 * 2 / 1000
                                            CalcPoleCGModule1(curEle, sdVolSum, faceArr, True, isLargeType, CGConditionQD, minCGCondition, mhdmcSJH.mode, mhdmcGJ.mode, mhdmcGCH.mode, strResult, colinfoLJY, strCptName, result, tempCp)
                                            remarkQDAcc.Add(result.Copy, CStr(remarkQD(i + 1)))
                                            qdAddedResult.Add(result.Copy, CStr(remarkQD(i)))
                                        End If
                                    End If

                                Next
                            End If


                            ' The design list is recomputed for every pair that passes the same
                            ' PubModule.CGCondition test, with no cache.
                            If remarkCur.Count > 0 Then
                                For i As Integer = 1 To remarkCur.Count Step 2
                                    CGConditionCur = remarkCur(i) * 1000
                                    If zcHeight > PubModule.CGCondition Then
                                        resultQD.formula = CTDia & CTDbl((radius / 1000)) & CircleLenQZ
                                        resultQD.result = radius * 3.14 * 2 / 1000
                                        Call CalcPoleCGModule1(curEle, sdVolSum, faceArr, True, isLargeType, CGConditionCur, minCGCondition, mhdmcSJH.mode, mhdmcGJ.mode, mhdmcGCH.mode, strResult, colinfoLJY, strCptName, resultQD, tempCp)
                                        remarkQDHeight.Add(resultQD.Copy, CStr(remarkCur(i + 1)))
                                    End If
                                Next
                            End If
                            ' Both graded collections are handed to AddResult under the count
                            ' name.
                            AddResult(colRemark, remarkHeight, remarkQDHeight, remarkQDAcc, strCptName)
                        End If
                    Case Dimension.FaceContentCal '界面面层
                        ' The face layer item is computed only under a user-defined rule and when
                        ' the design GJYS mode is not FQSXGD. Otherwise neither collection
                        ' receives it.
                        If IsUserDefineRule AndAlso mhdmcGJYS.mode <> CalCondition.FQSXGD Then
                            Dim strFirstCount As ArrayList = Nothing
                            Dim strSecondCount As ArrayList = Nothing
                            ' The shared path compares the GJYS, SJH and GJ modes (not GCH)
                            ' because those are what CalcQZCircleCGVol takes. boardPly and
                            ' grayBlock are passed on as well.
                            If GetUserDefineRule(curCptClass, strCptName, strFirstCount, strSecondCount) = True AndAlso zcHeight = zcHeightQD AndAlso mhdmcGJYS.mode = qdmhdmcGJYS.mode AndAlso mhdmcSJH.mode = qdmhdmcSJH.mode AndAlso mhdmcGJ.mode = qdmhdmcGJ.mode Then
                                CalcQZCircleCGVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, mhdmcGJYS, mhdmcSJH, mhdmcGJ, grayBlock, boardPly, result, strCptName, tempCp)
                                colRemark.Add(result, strCptName)
                                remarkHeight.Add(result, strCptName)
                            Else
                                CalcQZCircleCGVol(curEle, sdVolSum, radius, zcHeight, strFirstCount, mhdmcGJYS, mhdmcSJH, mhdmcGJ, grayBlock, boardPly, result, strCptName, tempCp)
                                CalcQZCircleCGVol(curEle, sdVolSum, radius, zcHeightQD, strSecondCount, qdmhdmcGJYS, qdmhdmcSJH, qdmhdmcGJ, grayBlock, boardPly, resultQD, strCptName, tempCp)
                                colRemark.Add(result, strCptName)
                                remarkHeight.Add(resultQD, strCptName)
                            End If
                        End If
                End Select
            End If
        Next

        ' Post-processing runs only under isQDDERule. Each collection is first resolved with its
        ' own mode (ZDYDE for colRemark, ZDYQD for remarkHeight), then GetQDResult works on both,
        ' and GetEnterpriseResult works on remarkHeight last.
        If isQDDERule Then
            Call GetItemResult(colRemark, Mode.ZDYDE)
            Call GetItemResult(remarkHeight, Mode.ZDYQD)
            Call GetQDResult(colRemark, remarkHeight)
            Call GetEnterpriseResult(remarkHeight)
        End If
    End Sub


End Class
