' Builds the quantity entries for one circular pole element, `curEle`. It first prepares shared
' inputs: a union solid, its face array, the radius and one characteristic string. It then walks
' the item names for the current type and, for each applied name, fills a `CalcResult` through a
' `Select Case` on the name. Each name ends up keyed under its own ID in two collections,
' `colResult` and `colQDResult`, either as one shared result or as two separately computed
' results. Class-level state such as `zcHeight`, `zcHeightQD`, `CGCondition` and `isQDDERule`
' steers every branch. When `isQDDERule` is set, both collections go through priority passes at
' the end.
Imports Autodesk.Revit.DB
Imports CPTCalc.PubModule
Imports CptLib
Imports ElevationLib
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算钢筋混凝土构造柱
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcGZZCircle()

        ' Merges every fine-detail solid of the element into one union solid. This single
        ' `solidUnion` is handed to every volume, area and module helper below, so all items
        ' measure the same geometry.
        Dim solidUnion As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))

        ' `GetPoleMoudle` turns the union solid into a `FaceArray`, which is kept in the variable
        ' `solids`. The area, JSJ and height-related helpers receive these faces, and the
        ' `TCCommon5` branch also passes them to `GetDedectionsCheckContent`.
        Dim solids As FaceArray = GetPoleMoudle(solidUnion)
        ' This one radius feeds every circumference, area and volume figure in the method, so a
        ' change to how it is chosen changes all items at once.
        Dim radius As Double = 0
        ' Slanted poles take the precomputed `SlantedPoleRadius`. Other poles ask
        ' `MemoryProperDataClass.GetPoleRadius` for a radius, passing the element and the area
        ' computed from the current graphic.
        If Slanted Then
            ''如果是斜柱子，则取斜半径
            radius = SlantedPoleRadius
        Else
            ' `CurGraphy.CalcArea()` is evaluated here as an input to the radius lookup, and it is
            ' read again in the `TCCommon1` branch as the area result itself.
            radius = MemoryProperDataClass.GetPoleRadius(curEle, CurGraphy.CalcArea())
        End If

        ' `CalcCoverLB` is called once, before the characteristic string is built and before any
        ' item is calculated, so it runs exactly once per pole whatever items follow.
        CalcCoverLB(curEle, False)

        Dim areaInter As Double = 0

        Dim colTest As Collection = New Collection()

        ' These start as -1, -1 and empty strings so that, if `GetTQD` assigns nothing through its
        ' by-reference arguments, the later calls still receive those starting values.
        Dim ltqdID As Integer = -1, ltqdGC As Integer = -1, ltqdConc As String = String.Empty, ltqdName As String = ""
        ' `GetTQD` looks up data for `curEle` using `TQD_ID` and writes it into the four locals.
        ' The same four values later reach both the characteristic text and the `TCCommon2`
        ' remarks.
        GetTQD(curEle, TQD_ID, ltqdID, ltqdGC, ltqdConc, ltqdName)
        ' The flag is derived only from the concrete text returned above. It is passed to both
        ' `AddTQDCharacteristic` and `AddTQDRemark`, so the characteristic and the remark stay
        ' consistent with each other.
        Dim bMs As Boolean = IsMs(ltqdConc)

        ' `colNames` sets the order in which items are processed. A name is only calculated if it
        ' is also present in `colAppliedItem`.
        Dim colNames As Collection = GetClassnameCount(MemoryProperDataClass.CurType) ''获取定额名称
        ' Every branch adds to this collection with `strNameID` as the key. A `Collection` rejects
        ' a duplicate key with an exception, so each name may be handled at most once per call.
        Dim colResult As Collection = New Collection() '' 工程量表达式集合
        ' This is the bill-side counterpart of `colResult` and is keyed the same way. Where
        ' quantity and bill rules agree, the very same `contentValue` is added to both
        ' collections.
        Dim colQDResult As Collection = New Collection()  '' 清单量表达式集合
        ' `curType` is cached for the `GetUserDefineRule` calls, while several other calls read
        ' `MemoryProperDataClass.CurType` directly. Both are assumed to hold the same value
        ' throughout the loop.
        Dim curType As String = MemoryProperDataClass.CurType
        Dim strAppliedItem As String = String.Empty
        ' Only names found in this collection pass the check at the top of the loop; every other
        ' name in `colNames` is skipped without any entry.
        Dim colAppliedItem As Collection = GetAppliedCountItem()
        '输出表达式
        Dim methodValue As CalcMethod = GetMethodValue(MainJSKZXSSMustFive)
        ' The quantity-side method values are fetched once for the four method keys. Their `.mode`
        ' fields are compared with the bill-side ones and are passed into the height-related
        ' helpers.
        Dim methodValueOutOrDown As CalcMethod = GetMethodValue(MainJSKZXSS)
        Dim methodValueVert As CalcMethod = GetMethodValue(MainJSKZXS)
        Dim methodValueOnePart As CalcMethod = GetMethodValue(ShangZhangGenJu)
        '输出表达式清单值
        Dim methodValueQD As CalcMethod = GetMethodQDValue(MainJSKZXSSMustFive)
        ' These are the bill-side method values for the same four keys. In `TJCCommon7`,
        ' `TCCommon6` and `TJCCommon8`, one computation serves both collections only when all
        ' three compared mode pairs match: Vert, OnePart and the MustFive value. `TCCommon7` uses
        ' the same rule but compares OutOrDown in place of Vert.
        Dim methodValueOutOrDownQD As CalcMethod = GetMethodQDValue(MainJSKZXSS)
        Dim methodValueVertQD As CalcMethod = GetMethodQDValue(MainJSKZXS)
        Dim methodValueOnePartQD As CalcMethod = GetMethodQDValue(ShangZhangGenJu)

        ' The text is built once and copied into the `.characteristic` field of every
        ' `CalcResult`, so all items of this pole carry the same characteristic. Each `Add` call
        ' appends in order, which fixes the order of the text.
        Dim strCharacteristic As String = ""


        '添加项目特征

        AddCharacteristic(curEle, strCharacteristic)
        ' The data from `GetTQD` is appended after the element's own characteristics. Moving this
        ' call reorders the characteristic text for every item.
        AddTQDCharacteristic(ltqdID, ltqdGC, bMs, ltqdName, strCharacteristic)
        'ZhuRongLiang       柱容量    柱容量     根据图纸标注计算
        Dim shengCapacity As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), HeadPureBetonVolume, m_doc)
        ' The value is read from the element's type, found via `GetTypeId`, rather than from the
        ' instance. All instances of one type therefore share this characteristic.
        AddCharacteristic(HeadPureBetonVolume, shengCapacity, strCharacteristic)

        '        JuZhiJinLiang         柱制作方式    技术指标要求 工厂化预制
        AddCharacteristic(HeadConstruction, Prefabricated, strCharacteristic)
        'JuZhiP                      柱截面周长
        Dim cirumference As Double = radius * 3.14 * 2 / 1000.0
        ' Circumference uses 3.14 as pi and is scaled down by 1000. For example, radius 200 gives
        ' 200 * 3.14 * 2 / 1000 = 1.256.
        AddCharacteristic(HeadGirtPerimeter, CTDbl(cirumference), strCharacteristic)

        'GaoDuYaoQiu            高度要求
        AddCharacteristic(HeadHeightRequired, CTDbl(zcHeight / 1000), strCharacteristic)

        ' The annotation is added last, so it sits at the end of the characteristic string.
        AddAnnotation(curEle, strCharacteristic)


        ' Each applied name goes through the `Select Case`. A name that matches no `Case` adds
        ' nothing to either collection.
        For Each strNameID As String In colNames
            If colAppliedItem.Contains(strNameID) Then
                ' `colHead` is created fresh for each item. It is filled by
                ' `GetPoleModuleOverGirderAndBoardArea` or `CalcGZZCGModule`, and read by
                ' `GetDedectionsCheckContent`.
                Dim colHead As New Collection()
                ' The quantity result and the bill result are separate objects, so the two sides
                ' can hold different values. Both start with the same characteristic and the same
                ' remark from `GetRemark`.
                Dim contentValue As CalcResult = New CalcResult() With {.characteristic = strCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strNameID)}
                Dim contentQDValue As CalcResult = New CalcResult() With {.characteristic = strCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strNameID)}
                Select Case strNameID
                    Case TJCCommon1

                        ' The result is just the height scaled by 1000; height 3000 gives 3. The
                        ' same object goes into both collections, so both sides always agree for
                        ' this name.
                        contentValue.formula = DiagonalBracze & CTDbl(height / 1000)
                        contentValue.result = height / 1000

                        colResult.Add(contentValue, strNameID)
                        colQDResult.Add(contentValue, strNameID)
                    Case JZ_NoString

                        ' The formula text shows radius times radius times `PI`, but the numeric
                        ' result uses 3.14. For example, radius 200 gives 200 * 200 * 3.14 / 1000
                        ' / 1000 = 0.1256.
                        contentValue.formula = DiagonalBracze & CTDbl(radius / 1000) & pMultiply & CTDbl(radius / 1000) & pMultiply & PI
                        contentValue.result = ((radius * radius * 3.14 / 1000.0) / 1000)

                        colResult.Add(contentValue, strNameID)
                        colQDResult.Add(contentValue, strNameID)
                    Case TCCommon2
                        '可能有清单定额表,则有冲突扣减，不扣减部分的体积
                        AddTQDRemark(ltqdID, ltqdGC, bMs, ltqdName, contentValue, contentQDValue)

                        contentValue.remark = volRemark
                        contentQDValue.remark = volRemark

                        '是否有项目特征清单表达式
                        If isQDDERule Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing
                            ' `GetUserDefineRule` fills the added and minused rule lists. If it
                            ' returns `True` and the two heights are equal, one volume computed
                            ' with the added rules is shared by both sides. Otherwise the quantity
                            ' side uses `zcHeight` with the added rules and the bill side uses
                            ' `zcHeightQD` with the minused rules. Because of `AndAlso`, the
                            ' heights are compared only when a rule was found.
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD Then
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, Nothing, contentValue, strNameID)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                ' In this path the lists may still be `Nothing` if
                                ' `GetUserDefineRule` returned `False`, and they are passed on
                                ' exactly as they are.
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, Nothing, contentValue, strNameID)
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeightQD, ruleMinusedCondition, Nothing, contentQDValue, strNameID)

                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If
                        End If

                    Case TCCommon3

                        ' A non-empty `templeteRemark` followed by `textXX` replaces the
                        ' `GetRemark` text on both sides before any height note is appended.
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            contentValue.remark = templeteRemark & textXX
                            contentQDValue.remark = templeteRemark & textXX
                        End If
                        ''首层高度和层高
                        Dim dHeight As Double = upheight - zcDownHeight

                        ' A height note is appended only when height-based counting is on and the
                        ' quantity height exceeds `CGCondition`. For example, `zcHeight` 4000 with
                        ' `CGCondition` 3000 appends `SpeCharZZZCGD`, then 4000, then `dyq`.
                        If isPoleAmountByHeight Then

                            If zcHeight > CGCondition Then
                                contentValue.remark &= SpeCharZZZCGD & CTDbl(zcHeight) & dyq
                            End If

                        End If


                        ' The bill remark is tested against `zcHeightQD` on its own, so one side
                        ' can carry the height note while the other does not.
                        If isPoleAmountByHeight Then

                            If zcHeightQD > CGCondition Then
                                contentQDValue.remark &= SpeCharZZZCGD & CTDbl(zcHeightQD) & dyq
                            End If

                        End If

                        ' This follows the same shared-or-split pattern as `TCCommon2`, with
                        ' `CalcGZZCircleVol` doing the work. Without `isQDDERule`, nothing is
                        ' added for this name.
                        If isQDDERule Then

                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD Then
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, Nothing, contentValue, strNameID)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, Nothing, contentValue, strNameID)
                                CalcGZZCircleVol(curEle, solidUnion, radius, zcHeightQD, ruleMinusedCondition, Nothing, contentQDValue, strNameID)

                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If

                        End If

                    Case TCCommon4

                        ' The remark handling matches `TCCommon3`. Only the helper differs:
                        ' `CalcGZZCircleArea` also receives the face array, a zero and `Nothing`.
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            contentValue.remark = templeteRemark & textXX
                            contentQDValue.remark = templeteRemark & textXX
                        End If
                        ''首层高度和层高
                        Dim dHeight As Double = upheight - zcDownHeight

                        If isPoleAmountByHeight Then

                            If zcHeight > CGCondition Then
                                contentValue.remark &= SpeCharZZZCGD & CTDbl(zcHeight) & dyq
                            End If

                        End If

                        If isPoleAmountByHeight Then

                            If zcHeightQD > CGCondition Then
                                contentQDValue.remark &= SpeCharZZZCGD & CTDbl(zcHeightQD) & dyq
                            End If

                        End If

                        If isQDDERule Then

                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing

                            ' The result is shared when a rule exists and the heights match.
                            ' Otherwise the quantity side and the bill side each get their own
                            ' area computed from their own height and rule list.
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD Then
                                CalcGZZCircleArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, 0, Nothing, contentValue, strNameID)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                CalcGZZCircleArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, 0, Nothing, contentValue, strNameID)
                                CalcGZZCircleArea(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, 0, Nothing, contentQDValue, strNameID)

                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If

                        End If

                    Case TCCommon5

                        ' With `isQDDERule`, the JSJ helper fills the results and `Continue For`
                        ' ends the item. Without it, the block after `Else` computes the value
                        ' inline from a single rule list.
                        If isQDDERule Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD Then
                                CalcGZZCircleJSJ(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, contentValue, strNameID)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                CalcGZZCircleJSJ(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, contentValue, strNameID)
                                CalcGZZCircleJSJ(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, contentQDValue, strNameID)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If
                            Continue For
                        Else
                            ' This overload returns one rule list. Only `TJCCommon9` and
                            ' `TJCCommon4` matter here: they hand the girder collection and the
                            ' floor collection to the area helper, and any collection not selected
                            ' is passed as `Nothing`.
                            Dim itemRule As ArrayList = GetUserDefineRule(curType, strNameID)

                            Dim boardGirderArea As New PoleAreaInterElem
                            Dim areaGB As Double = 0
                            Dim areaModule As Double = 0

                            Dim colGirderIn As Collection = Nothing
                            Dim colBoardIn As Collection = Nothing
                            If Not itemRule Is Nothing AndAlso itemRule.Count > 0 Then
                                If itemRule.Contains(TJCCommon9) Then
                                    colGirderIn = colGirder
                                End If
                                If itemRule.Contains(TJCCommon4) Then
                                    colBoardIn = colFloor
                                End If
                            End If

                            Dim areaCircle As Double = 0
                            ' Fills `areaModule`, `areaGB`, `areaCircle` and `colHead` through
                            ' by-reference arguments. The three areas are subtracted in the result
                            ' below.
                            GetPoleModuleOverGirderAndBoardArea(curEle, 0, colBoardIn, colGirderIn, boardGirderArea.listInterRFQGirder, True, False, CGCondition, Nothing, Nothing, areaModule, areaGB, areaCircle, colHead)

                            ' The formula text and the numeric result are built separately, so a
                            ' change to one does not update the other.
                            contentValue.formula = DiagonalBracze & CTDbl(radius / 1000) & pMultiply & CTDbl(height / 1000) & subSymbol & SpeCharQZZMK & pMultiply & CTDbl(areaGB / 1000 / 1000) & subSymbol & SpeCharKC & pMultiply & CTDbl(areaCircle / 1000 / 1000) & addsymbol & CTDbl(areaModule / 1000 / 1000)

                            ' For example, radius 200 and height 3000 with all three areas zero
                            ' give (1256 + 3600) * 3000 / 1000 / 1000 = 14.568. Each area is
                            ' scaled by 1000 * 1000 before it is subtracted.
                            contentValue.result = ((radius * 3.14 * 2 + 3600) * height / 1000 / 1000) - (areaGB / 1000 / 1000) - (areaModule / 1000 / 1000) - (areaCircle / 1000 / 1000)

                            ' This call passes the face array. The `TCCommon1` branch passes the
                            ' element instead.
                            GetDedectionsCheckContent(solids, colHead, MemoryProperDataClass.CurType, strNameID, contentValue)

                            colResult.Add(contentValue, strNameID)
                            colQDResult.Add(contentValue, strNameID)
                        End If

                    Case TJCCommon7
                        '外露面积+反边
                        If isQDDERule Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing

                            ' Sharing here needs five things to match: a rule must exist, the
                            ' heights must match, and the Vert, OnePart and MustFive modes must
                            ' match. Otherwise the bill side uses `zcHeightQD`, `zcUpHeightQD`,
                            ' the minused rules and the bill-side method values. Nothing is added
                            ' unless `isQDDERule` is set.
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD AndAlso methodValueVert.mode = methodValueVertQD.mode AndAlso methodValueOnePart.mode = methodValueOnePartQD.mode AndAlso methodValue.mode = methodValueQD.mode Then
                                CalcGZZCircleCGArea(curEle, solidUnion, solids, radius, zcHeight, zcUpHeight, ruleAddedCondition, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                CalcGZZCircleCGArea(curEle, solidUnion, solids, radius, zcHeight, zcUpHeight, ruleAddedCondition, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                CalcGZZCircleCGArea(curEle, solidUnion, solids, radius, zcHeightQD, zcUpHeightQD, ruleMinusedCondition, methodValueVertQD, methodValueOnePartQD, methodValueQD, 0, Nothing, contentQDValue, strNameID, strCharacteristic)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If
                        End If

                    Case TCCommon6
                        ' When the rule name lacks `CutSheetWall` and `CGCondition` is 0,
                        ' `contentValue` is stored as it was initialised, with no figures
                        ' computed, and the item ends.
                        If Not PubModule.curCalcRuleName.Contains(CutSheetWall) AndAlso PubModule.CGCondition = 0 Then

                            AddResult(colResult, colQDResult, contentValue, strNameID)
                            Continue For

                        End If

                        ' These hold nested per-height entries. Despite the suffixes,
                        ' `colItemAmtQD` collects the `colYS` results and goes into `colResult`,
                        ' while `colItemAmt` collects the `colQD` results and goes into
                        ' `colQDResult`.
                        Dim colItemAmt = New Collection()
                        Dim colItemAmtQD = New Collection()

                        If PubModule.isQDDERule Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing
                            '模板工程量与清单工程量的措施计算工程量方式、切除方式、淹没方式都相同，只有量纲不同，直接乘千
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD AndAlso methodValueVert.mode = methodValueVertQD.mode AndAlso methodValueOnePart.mode = methodValueOnePartQD.mode AndAlso methodValue.mode = methodValueQD.mode Then
                                Dim colYS As Collection = Nothing
                                Dim colQD As Collection = Nothing
                                ' `GetItemAddValue` fills two flat lists of pairs. The odd
                                ' position holds a height value and the next position holds the
                                ' key for that entry, which is why the loops step by 2.
                                GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired, colYS, colQD)
                                ' Results are cached by height text. In this branch the same cache
                                ' serves the `colQD` loop too, so a bill height already computed
                                ' for the quantity list reuses that result. That reuse relies on
                                ' the matching heights and modes checked above.
                                Dim tempColHandled As Collection = New Collection()
                                If colYS.Count > 0 Then

                                    ' For example, `colYS` = {5, k1, 5, k2} computes once at 5000
                                    ' and stores it under k1. The second pair finds "5" in the
                                    ' cache and stores that result again under k2.
                                    For itemAadd = 1 To colYS.Count Step 2

                                        If tempColHandled.Contains(CStr(colYS(itemAadd))) Then
                                            ' On a cache hit, `contentQDValue` is pointed at the
                                            ' cached object, and what `Copy()` returns is stored
                                            ' under the entry key.
                                            contentQDValue = CType(tempColHandled(colYS(itemAadd)), CalcResult)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                        Else
                                            ' The list value is scaled by 1000 before use; 5
                                            ' becomes 5000. It is passed as the height argument to
                                            ' the area helper.
                                            Dim jclYSHeight As Double = colYS(itemAadd) * 1000
                                            CalcGZZCircleCGYSArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, jclYSHeight, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentQDValue, strNameID, strCharacteristic)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                            tempColHandled.Add(contentQDValue.Copy(), CStr(colYS(itemAadd)))
                                        End If

                                    Next
                                End If
                                If colQD.Count > 0 Then
                                    For itemAadd = 1 To colQD.Count Step 2

                                        If tempColHandled.Contains(CStr(colQD(itemAadd))) Then
                                            contentValue = CType(tempColHandled(colQD(itemAadd)), CalcResult)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                        Else
                                            Dim strQD As Double = colQD(itemAadd) * 1000
                                            ' The bill side uses `zcHeightQD`, the minused rules
                                            ' and the bill method values. With the shared cache,
                                            ' it is only reached for heights the `colYS` loop did
                                            ' not already compute.
                                            CalcGZZCircleCGYSArea(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, strQD, methodValueVertQD, methodValueOnePartQD, methodValueQD, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                            tempColHandled.Add(contentValue.Copy(), CStr(colQD(itemAadd)))
                                        End If

                                    Next
                                End If
                                ' Whole nested collections are stored under `strNameID`, not
                                ' single `CalcResult` objects. Anything reading this key must
                                ' expect a `Collection` for this name.
                                colResult.Add(colItemAmtQD, strNameID)
                                colQDResult.Add(colItemAmt, strNameID)
                            Else

                                Dim colYS As Collection = Nothing
                                Dim colQD As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired, colYS, colQD)
                                ' In the non-shared branch, the `colYS` cache covers quantity
                                ' heights only. The `colQD` loop below gets its own cache.
                                Dim tempColHandled As Collection = New Collection()
                                If colYS.Count > 0 Then

                                    For itemAadd = 1 To colYS.Count Step 2

                                        If tempColHandled.Contains(CStr(colYS(itemAadd))) Then
                                            contentQDValue = CType(tempColHandled(colYS(itemAadd)), CalcResult)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                        Else
                                            Dim jclYSHeight As Double = colYS(itemAadd) * 1000
                                            CalcGZZCircleCGYSArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, jclYSHeight, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentQDValue, strNameID, strCharacteristic)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                            tempColHandled.Add(contentQDValue.Copy(), CStr(colYS(itemAadd)))
                                        End If

                                    Next
                                End If
                                ' A separate cache keeps bill results apart from quantity results,
                                ' because the two sides may differ in height, rules or modes here.
                                Dim tempColQDHandled As Collection = New Collection()
                                If colQD.Count > 0 Then


                                    For itemAadd = 1 To colQD.Count Step 2

                                        If tempColQDHandled.Contains(CStr(colQD(itemAadd))) Then
                                            contentValue = CType(tempColQDHandled(colQD(itemAadd)), CalcResult)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                        Else
                                            Dim strQD As Double = colQD(itemAadd) * 1000
                                            CalcGZZCircleCGYSArea(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, strQD, methodValueVertQD, methodValueOnePartQD, methodValueQD, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                            tempColQDHandled.Add(contentValue.Copy(), CStr(colQD(itemAadd)))
                                        End If

                                    Next
                                End If
                                colResult.Add(colItemAmtQD, strNameID)
                                colQDResult.Add(colItemAmt, strNameID)
                            End If
                            ' With `isQDDERule` set, the item ends here. The inline module
                            ' calculation below only runs without it.
                            Continue For
                        End If

                        ' When the Vert mode is `TJCGWND`, the item stores its initial
                        ' `contentValue` and stops.
                        If methodValueVert.mode = TJCGWND Then
                            AddResult(colResult, colQDResult, contentValue, strNameID)
                            Continue For
                        End If
                        Dim lYMYSheight As Double = 0
                        ' Both lists are read as flat pairs of height and key, the same way as in
                        ' the `isQDDERule` path.
                        Dim lowestQD As Collection = GetQDAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired)
                        Dim highestAdd As Double = 0
                        Dim lowestYS As Collection = GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired)

                        ' Each flag in the rule list selects which neighbouring elements are given
                        ' to `boardGirderArea`. Flags that are absent leave the matching member
                        ' unset.
                        Dim itemRule As ArrayList = GetUserDefineRule(curType, strNameID)

                        Dim boardGirderArea As New PoleAreaInterElem

                        Dim bModuleHasGirder As Boolean = False

                        ' `colHandled` is never assigned in this block and reaches
                        ' `CalcGZZCGModule` as `Nothing`.
                        Dim colHandled As Collection = Nothing
                        If Not itemRule Is Nothing AndAlso itemRule.Count > 0 Then

                            ' `TJCCommon3` and `TJCCommon6` keep only the elements that
                            ' `FilterIntersectElement` returns for `curEle`. If either filter
                            ' finds any, `bModuleHasGirder` is set.
                            If itemRule.Contains(TJCCommon3) Then
                                boardGirderArea.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If Not boardGirderArea.colInterZM Is Nothing AndAlso boardGirderArea.colInterZM.Count > 0 Then
                                    bModuleHasGirder = True
                                End If

                            End If

                            If itemRule.Contains(TJCCommon6) Then

                                boardGirderArea.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If Not boardGirderArea.colInterZD Is Nothing AndAlso boardGirderArea.colInterZD.Count > 0 Then
                                    bModuleHasGirder = True
                                End If
                            End If

                            ' The other flags pass whole collections without filtering;
                            ' `TJCCommon2` and `TJCCommon9` each also pass a second list.
                            If itemRule.Contains(TJCCommon2) Then

                                boardGirderArea.colInterPole = colPole
                                boardGirderArea.listInterRFQPole = colRFQPole
                            End If

                            If itemRule.Contains(TJCCommon10) Then
                                boardGirderArea.colInterTWall = colTwall
                            End If

                            If itemRule.Contains(TJCCommon9) Then
                                boardGirderArea.colInterGirder = colGirder
                                boardGirderArea.listInterRFQGirder = colRFQGirder
                            End If

                            If itemRule.Contains(TJCCommon4) Then
                                boardGirderArea.colInterBoard = colFloor
                            End If

                            If itemRule.Contains(TJCCommon5) Then
                                boardGirderArea.colInterStairsLanding = colStairsLanding '添加平台与过滤
                            End If

                            If itemRule.Contains(TJCCommon11) Then
                                boardGirderArea.colInterJCL = colJCL
                            End If

                            If itemRule.Contains(TJCCommon12) Then
                                boardGirderArea.colInterMCD = colMCD
                            End If
                        End If


                        ' This cache covers the `lowestQD` loop only, keyed by height text.
                        Dim colItemresult = New Collection()


                        If lowestQD.Count > 0 Then
                            For itemAadd = 1 To lowestQD.Count Step 2
                                If colItemresult.Contains(CStr(lowestQD(itemAadd))) Then
                                    contentValue = CType(colItemresult(lowestQD(itemAadd)), CalcResult)
                                    colItemAmt.Add(contentValue.Copy(), CStr(lowestQD(itemAadd + 1)))
                                Else
                                    lYMYSheight = lowestQD(itemAadd) * 1000
                                    ' Only heights below the pole height produce an entry. For
                                    ' example, with `zcHeight` 4500, the value 4 (4000) is
                                    ' computed, while 5 (5000) is left out with no key added.
                                    If zcHeight > lYMYSheight Then
                                        contentValue.formula = DiagonalBracze & CTDbl(radius / 1000) & addsymbolSpace & UpDownMyheight & FullLessFH
                                        ' The result is seeded with the circumference before
                                        ' `contentValue` is handed to `CalcGZZCGModule`, together
                                        ' with the scaled height and the collected neighbours.
                                        ' Radius 200 seeds 1.256.
                                        contentValue.result = (radius * 3.14 * 2 / 1000)
                                        CalcGZZCGModule(curEle, solidUnion, solids, bModuleHasGirder, False, lYMYSheight, 0, methodValueOnePart.mode, methodValue.mode, methodValueVert.mode, boardGirderArea, colHandled, strNameID, contentValue, colHead, strCharacteristic)
                                        colItemAmt.Add(contentValue.Copy(), CStr(lowestQD(itemAadd + 1)))
                                        colItemresult.Add(contentValue.Copy(), CStr(lowestQD(itemAadd)))
                                    End If
                                End If
                            Next
                        End If

                        ' This loop has no cache, so a height listed twice is computed twice. It
                        ' fills `colItemAmtQD`, which goes into `colResult`.
                        If lowestYS.Count > 0 Then
                            For itemAadd = 1 To lowestYS.Count Step 2

                                highestAdd = lowestYS(itemAadd) * 1000

                                If zcHeight > highestAdd Then

                                    contentQDValue.formula = DiagonalBracze & CTDbl(radius / 1000) & addsymbolSpace & UpDownMyheight & FullLessFH
                                    contentQDValue.result = (radius * 3.14 * 2 / 1000)
                                    CalcGZZCGModule(curEle, solidUnion, solids, bModuleHasGirder, False, highestAdd, 0, methodValueOnePart.mode, methodValue.mode, methodValueVert.mode, boardGirderArea, colHandled, strNameID, contentQDValue, colHead, strCharacteristic)
                                    colItemAmtQD.Add(contentQDValue.Copy(), CStr(lowestYS(itemAadd + 1)))
                                End If

                            Next
                        End If

                        ' This overload receives both nested collections in one call, unlike the
                        ' single-value overload used for the early exits.
                        AddResult(colResult, colQDResult, colItemAmtQD, colItemAmt, strNameID)

                    Case TJCCommon8
                        ' This mirrors `TCCommon6`, but uses `CalcGZZCircleCGYXArea` and
                        ' `CalcGZZCGModule1`, and `CalcGZZCGModule1` receives no `colHead`.
                        If Not PubModule.curCalcRuleName.Contains(CutSheetWall) AndAlso PubModule.CGCondition = 0 Then

                            AddResult(colResult, colQDResult, contentValue, strNameID)
                            Continue For

                        End If

                        Dim colItemAmt = New Collection()
                        Dim colItemAmtQD = New Collection()


                        If PubModule.isQDDERule Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing
                            '模板工程量与清单工程量的措施计算工程量方式、切除方式、淹没方式都相同，只有量纲不同，直接乘千
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD AndAlso methodValueVert.mode = methodValueVertQD.mode AndAlso methodValueOnePart.mode = methodValueOnePartQD.mode AndAlso methodValue.mode = methodValueQD.mode Then
                                Dim colYS As Collection = Nothing
                                Dim colQD As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired, colYS, colQD)

                                ' As in `TCCommon6`, one cache is shared by the quantity and bill
                                ' lists only in this fully matching branch.
                                Dim tempColHandled As Collection = New Collection()

                                If colYS.Count > 0 Then
                                    For itemAadd = 1 To colYS.Count Step 2

                                        If tempColHandled.Contains(CStr(colYS(itemAadd))) Then
                                            contentQDValue = CType(tempColHandled(colYS(itemAadd)), CalcResult)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                        Else
                                            Dim jclYSHeight As Double = colYS(itemAadd) * 1000
                                            CalcGZZCircleCGYXArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, jclYSHeight, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentQDValue, strNameID, strCharacteristic)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                            tempColHandled.Add(contentQDValue.Copy(), CStr(colYS(itemAadd)))
                                        End If
                                    Next
                                End If

                                If colQD.Count > 0 Then
                                    For itemAadd = 1 To colQD.Count Step 2

                                        If tempColHandled.Contains(CStr(colQD(itemAadd))) Then
                                            contentValue = CType(tempColHandled(colQD(itemAadd)), CalcResult)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                        Else
                                            Dim strQD As Double = colQD(itemAadd) * 1000
                                            CalcGZZCircleCGYXArea(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, strQD, methodValueVertQD, methodValueOnePartQD, methodValueQD, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                            tempColHandled.Add(contentValue.Copy(), CStr(colQD(itemAadd)))
                                        End If
                                    Next
                                End If
                                colResult.Add(colItemAmtQD, strNameID)
                                colQDResult.Add(colItemAmt, strNameID)

                            Else


                                Dim colYS As Collection = Nothing
                                Dim colQD As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired, colYS, colQD)
                                Dim tempColHandled As Collection = New Collection()

                                If colYS.Count > 0 Then
                                    For itemAadd = 1 To colYS.Count Step 2

                                        If tempColHandled.Contains(CStr(colYS(itemAadd))) Then
                                            contentQDValue = CType(tempColHandled(colYS(itemAadd)), CalcResult)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                        Else
                                            Dim jclYSHeight As Double = colYS(itemAadd) * 1000
                                            CalcGZZCircleCGYXArea(curEle, solidUnion, solids, radius, zcHeight, ruleAddedCondition, jclYSHeight, methodValueVert, methodValueOnePart, methodValue, 0, Nothing, contentQDValue, strNameID, strCharacteristic)
                                            colItemAmtQD.Add(contentQDValue.Copy(), CStr(colYS(itemAadd + 1)))
                                            tempColHandled.Add(contentQDValue.Copy(), CStr(colYS(itemAadd)))
                                        End If
                                    Next
                                End If

                                ' `tempHandled` keeps bill results apart from the quantity cache
                                ' when the two sides differ.
                                Dim tempHandled As Collection = New Collection()

                                If colQD.Count > 0 Then

                                    For itemAadd = 1 To colQD.Count Step 2

                                        If tempHandled.Contains(CStr(colQD(itemAadd))) Then
                                            contentValue = CType(tempHandled(colQD(itemAadd)), CalcResult)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                        Else
                                            Dim strQD As Double = colQD(itemAadd) * 1000
                                            CalcGZZCircleCGYXArea(curEle, solidUnion, solids, radius, zcHeightQD, ruleMinusedCondition, strQD, methodValueVertQD, methodValueOnePartQD, methodValueQD, 0, Nothing, contentValue, strNameID, strCharacteristic)
                                            colItemAmt.Add(contentValue.Copy(), CStr(colQD(itemAadd + 1)))
                                            tempHandled.Add(contentValue.Copy(), CStr(colQD(itemAadd)))
                                        End If
                                    Next
                                End If
                                colResult.Add(colItemAmtQD, strNameID)
                                colQDResult.Add(colItemAmt, strNameID)
                            End If
                            Continue For
                        End If

                        ' A Vert mode of `TJCGWND` stores the initial `contentValue` and ends the
                        ' item, the same as in `TCCommon6`.
                        If methodValueVert.mode = TJCGWND Then
                            AddResult(colResult, colQDResult, contentValue, strNameID)
                            Continue For
                        End If




                        Dim lYMYXheight As Double = 0


                        Dim lowestQD As Collection = GetQDAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired)
                        Dim highestAdd As Double = 0
                        Dim lowestYX As Collection = GetItemAddValue(MemoryProperDataClass.CurType, strNameID, HeadHeightRequired)

                        Dim itemRule As ArrayList = GetUserDefineRule(curType, strNameID)

                        Dim boardGirderArea As New PoleAreaInterElem

                        Dim bModuleHasGirder As Boolean = False

                        Dim colHandled As Collection = Nothing
                        ' The neighbour selection and the `bModuleHasGirder` rule are the same as
                        ' in `TCCommon6`.
                        If Not itemRule Is Nothing AndAlso itemRule.Count > 0 Then

                            If itemRule.Contains(TJCCommon3) Then
                                boardGirderArea.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If Not boardGirderArea.colInterZM Is Nothing AndAlso boardGirderArea.colInterZM.Count > 0 Then
                                    bModuleHasGirder = True
                                End If
                            End If

                            If itemRule.Contains(TJCCommon6) Then

                                boardGirderArea.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If Not boardGirderArea.colInterZD Is Nothing AndAlso boardGirderArea.colInterZD.Count > 0 Then
                                    bModuleHasGirder = True
                                End If
                            End If

                            If itemRule.Contains(TJCCommon2) Then

                                boardGirderArea.colInterPole = colPole
                                boardGirderArea.listInterRFQPole = colRFQPole
                            End If

                            If itemRule.Contains(TJCCommon10) Then
                                boardGirderArea.colInterTWall = colTwall
                            End If

                            If itemRule.Contains(TJCCommon9) Then
                                boardGirderArea.colInterGirder = colGirder
                                boardGirderArea.listInterRFQGirder = colRFQGirder
                            End If

                            If itemRule.Contains(TJCCommon4) Then
                                boardGirderArea.colInterBoard = colFloor
                            End If

                            If itemRule.Contains(TJCCommon5) Then
                                boardGirderArea.colInterStairsLanding = colStairsLanding '添加平台与过滤
                            End If

                            If itemRule.Contains(TJCCommon11) Then
                                boardGirderArea.colInterJCL = colJCL
                            End If

                            If itemRule.Contains(TJCCommon12) Then
                                boardGirderArea.colInterMCD = colMCD
                            End If
                        End If


                        Dim colItemresult = New Collection()

                        If lowestQD.Count > 0 Then
                            For itemAadd = 1 To lowestQD.Count Step 2

                                If colItemresult.Contains(CStr(lowestQD(itemAadd))) Then
                                    contentValue = CType(colItemresult(lowestQD(itemAadd)), CalcResult)
                                    colItemAmt.Add(contentValue.Copy(), CStr(lowestQD(itemAadd + 1)))
                                Else
                                    lYMYXheight = lowestQD(itemAadd) * 1000
                                    ' Unlike `TCCommon6`, the test compares `zcHeight` with
                                    ' `CGCondition` rather than with the listed height. Either
                                    ' every pair is computed or none is. For example, `zcHeight`
                                    ' 4000 with `CGCondition` 3000 computes all pairs, whatever
                                    ' their listed heights.
                                    If zcHeight > CGCondition Then
                                        contentValue.formula = DiagonalBracze & CTDbl(radius / 1000) & addsymbolSpace & UpDownMyheight & FullLessFH
                                        contentValue.result = (radius * 3.14 * 2 / 1000)
                                        CalcGZZCGModule1(curEle, solidUnion, solids, bModuleHasGirder, False, lYMYXheight, 0, methodValueOnePart.mode, methodValue.mode, methodValueVert.mode, boardGirderArea, colHandled, strNameID, contentValue, strCharacteristic)
                                        colItemAmt.Add(contentValue.Copy(), CStr(lowestQD(itemAadd + 1)))
                                        colItemresult.Add(contentValue.Copy(), CStr(lowestQD(itemAadd)))
                                    End If
                                End If
                            Next
                        End If

                        If lowestYX.Count > 0 Then
                            For itemAadd = 1 To lowestYX.Count Step 2

                                highestAdd = lowestYX(itemAadd) * 1000
                                ' The quantity loop uses the same `CGCondition` test and has no
                                ' cache.
                                If zcHeight > CGCondition Then

                                    contentQDValue.formula = DiagonalBracze & CTDbl(radius / 1000) & addsymbolSpace & UpDownMyheight & FullLessFH
                                    contentQDValue.result = (radius * 3.14 * 2 / 1000)
                                    CalcGZZCGModule1(curEle, solidUnion, solids, bModuleHasGirder, False, highestAdd, 0, methodValueOnePart.mode, methodValue.mode, methodValueVert.mode, boardGirderArea, colHandled, strNameID, contentQDValue, strCharacteristic)
                                    colItemAmtQD.Add(contentQDValue.Copy(), CStr(lowestYX(itemAadd + 1)))
                                End If

                            Next
                        End If

                        AddResult(colResult, colQDResult, colItemAmtQD, colItemAmt, strNameID)

                    Case TCCommon1

                        ' This branch tests `IsUserDefineRule`, not `isQDDERule`. When it is
                        ' false, `contentValue` keeps its initial formula and result. When it is
                        ' true, the result is the graphic's computed area scaled by 1000 * 1000,
                        ' while the formula text shows radius, radius and `PI`.
                        If PubModule.IsUserDefineRule Then

                            contentValue.formula = DiagonalBracze & CTDbl(radius / 1000) & pMultiply & CTDbl(radius / 1000) & pMultiply & PI
                            contentValue.result = (CurGraphy.CalcArea() / 1000 / 1000)

                        End If

                        ' This call takes the element itself. The `TCCommon5` branch passes the
                        ' face array.
                        GetDedectionsCheckContent(curEle, colHead, MemoryProperDataClass.CurType, strNameID, contentValue)

                        colResult.Add(contentValue, strNameID)
                        colQDResult.Add(contentValue, strNameID)
                    Case TCCommon7
                        ' This also tests `IsUserDefineRule`, and it needs the OutOrDown mode not
                        ' to be `TJCGWND`. Otherwise nothing is added for this name. Here the
                        ' OutOrDown method values take the place of the Vert ones.
                        If PubModule.IsUserDefineRule AndAlso methodValueOutOrDown.mode <> TJCGWND Then
                            Dim ruleAddedCondition As ArrayList = Nothing
                            Dim ruleMinusedCondition As ArrayList = Nothing

                            ' Sharing needs a rule, equal heights, and matching OutOrDown, OnePart
                            ' and MustFive modes. Otherwise the bill volume is computed from
                            ' `zcHeightQD`, the minused rules and the bill method values.
                            If GetUserDefineRule(curType, strNameID, ruleAddedCondition, ruleMinusedCondition) AndAlso zcHeight = zcHeightQD AndAlso methodValueOutOrDown.mode = methodValueOutOrDownQD.mode AndAlso methodValueOnePart.mode = methodValueOnePartQD.mode AndAlso methodValue.mode = methodValueQD.mode Then
                                CalcGZZCircleCGVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, methodValueOutOrDown, methodValueOnePart, methodValue, Nothing, 0, contentValue, strNameID, strCharacteristic)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentValue, strNameID)
                            Else
                                CalcGZZCircleCGVol(curEle, solidUnion, radius, zcHeight, ruleAddedCondition, methodValueOutOrDown, methodValueOnePart, methodValue, Nothing, 0, contentValue, strNameID, strCharacteristic)
                                CalcGZZCircleCGVol(curEle, solidUnion, radius, zcHeightQD, ruleMinusedCondition, methodValueOutOrDownQD, methodValueOnePartQD, methodValueQD, Nothing, 0, contentQDValue, strNameID, strCharacteristic)
                                colResult.Add(contentValue, strNameID)
                                colQDResult.Add(contentQDValue, strNameID)
                            End If

                        End If
                End Select
            End If
        Next


        '优先级检查
        If PubModule.isQDDERule Then
            ' Each collection first gets its own priority pass with its own mode.
            GetItemResult(colResult, Mode.ZDYDE)
            GetItemResult(colQDResult, Mode.ZDYQD)
            ' `GetQDResult` then works on both collections together, and `GetEnterpriseResult`
            ' runs last, on the bill collection only.
            GetQDResult(colResult, colQDResult)
            GetEnterpriseResult(colQDResult)
        End If


    End Sub

End Class
