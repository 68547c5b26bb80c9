' Works out the quantity results for the current board element under two parallel rule sets: a
' main side built in calcres and tmpResult, and a QD side built in calcresQD and tmpResultQD. It
' first gathers shared inputs: slope factor, multi-draw flag, length, area, girder data, condition
' heights, solid geometry, joint and DG parameters, the method settings for each side and one
' characteristic text. It then walks the class's item names and sends each applied item to
' CalcBjyVol, CalcBjyCGVol, CalcBjyArea, CalcBoardCGArea or CalcBoardCGModule. When a user-defined
' rule applies and both sides' parameters match, one calculation is shared; otherwise each side is
' computed with its own formula list, heights and methods. The collected results are then
' post-processed in a fixed order. The code also reads and writes instance state such as zcHeight,
' zcHeightQD, CGCondition and ZJCCondition.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CPTCalc.ClassifyTextLib
Imports ElevationLib
Imports btFy13pd5uf4WC4h18


Partial Public Class BoardClass
    Inherits BaseGraphy


    '接驳件计算参数定义
    '洞高度、洞宽度、洞口减圆法标识


    Private Sub CalcBJY()

        Dim doc1 As Document = m_doc
        Dim app1 As Autodesk.Revit.ApplicationServices.Application = m_app
        Dim ele As Element = Me.curEle
        Dim isShadow As Boolean = False
        ' The slope factor from GetBoardXS is passed to every calculator below. It is also the
        ' divisor that produces the angle further down.
        Dim bongon As Double = GetBoardXS(doc1, app1, ele, isShadow) '斜邦度
        Dim isMultiDraw As Boolean
        ' The multi-draw flag is computed once and shared by every item calculation.
        isMultiDraw = IsMultiplyDraw(curEle, PubModule.m_doc, PubModule.m_app, CurGraphy)


        Dim area As Double = 0
        ' Length and area come from the current graphic. CalcArea receives method and area before
        ' they are forwarded unchanged to the calculators.
        Dim len1 As Double = CurGraphy.CalcLen()
        Dim method As String = ""
        CalcArea(CurGraphy, method, area)
        Dim jlClass As Collection
        jlClass = GetBoardGirderEndCrossGirder(curEle, colGirder)

        ' The bounds start at Integer.MaxValue. If GetConditionValue leaves them unchanged, the
        ' ×1000 scaling below turns them into 2147483647000, so an upper-bound test such as
        ' zcHeight <= MinHH2 passes for any realistic height.
        Dim MinHH2 As Double = Integer.MaxValue
        Dim MaxHH2 As Double = Integer.MaxValue
        Dim hitemstr1 As String = kgbOBx7BanbFa22Hp9.ol99ukmDA(11816)
        GetConditionValue(hitemstr1, MinHH2, MaxHH2)

        ' These bounds are read with the same condition string as MinHH2/MaxHH2.
        Dim minhh1 As Double = Integer.MaxValue
        Dim maxhh1 As Double = Integer.MaxValue
        GetConditionValue(hitemstr1, minhh1, maxhh1)


        ' A second condition string gives the minHH4/maxHH4 pair. CalcBoardCGArea uses it, and the
        ' area item's merge test compares the pair.
        Dim minHH4 As Double = Integer.MaxValue
        Dim maxHH4 As Double = Integer.MaxValue
        Dim hitemstr2 As String = kgbOBx7BanbFa22Hp9.ol99ukmDA(11842)
        GetConditionValue(hitemstr2, minHH4, maxHH4)

        ' Scaling by 1000, rounded to 4 places away from zero, puts the bounds on the same scale
        ' as zcHeight, which the characteristic step divides by 1000. For example, 3.6 becomes
        ' 3600 and 0.00005 becomes 0.05.
        MinHH2 = Math.Round(MinHH2 * 1000, 4, MidpointRounding.AwayFromZero)
        MaxHH2 = Math.Round(MaxHH2 * 1000, 4, MidpointRounding.AwayFromZero)

        minhh1 = Math.Round(minhh1 * 1000, 4, MidpointRounding.AwayFromZero)
        maxhh1 = Math.Round(maxhh1 * 1000, 4, MidpointRounding.AwayFromZero)

        minHH4 = Math.Round(minHH4 * 1000, 4, MidpointRounding.AwayFromZero)
        maxHH4 = Math.Round(maxHH4 * 1000, 4, MidpointRounding.AwayFromZero)

        Dim boardArea1 As Double = 0
        Dim boardArea2 As Double = 0
        Dim boardArea3 As Double = 0
        Dim boardArea4 As Double = 0

        ' The three face lists and four area totals are handed to IsStanderBoard before any area
        ' calculator reads them. The later calls pass boardArea2 and boardArea3 as strings through
        ' CStr.
        Dim boardAreaFace1 As New List(Of Face) '1，2面含面积
        Dim boardAreaFace2 As New List(Of Face) '3面含面积
        Dim boardAreaFace3 As New List(Of Face) '4面含面积

        Dim standerboard As Boolean = IsStanderBoard(curEle, boardArea1, boardAreaFace1, boardArea2, boardAreaFace2, boardArea3, boardAreaFace3, boardArea4)
        Dim sb As Solid = Nothing
        ' GetBoardSolid takes the standard-board flag, so the geometry used by the calculators
        ' depends on the result of IsStanderBoard.
        Dim solidboard As Solid = GetBoardSolid(curEle, standerboard, sb)

        ' The suffix 1 values go to main-side calls and the suffix 2 values to QD-side calls.
        ' Several merge tests compare them in pairs, such as w1 = w2 and hh1 = hh2.
        Dim h1 As Double = 0
        Dim hw1 As Double = 0
        Dim hh1 As Double = 0
        Dim w1 As Double = 0
        Dim h2 As Double = 0
        Dim hw2 As Double = 0
        Dim hh2 As Double = 0
        Dim w2 As Double = 0
        Dim CfMsForm As String = String.Empty

        Dim lo As Collection = Nothing
        Dim jsjParam As Collection = GetJSJParam(curEle, colJSJ, lo)
        Dim dgParam As Collection = GetDGParam(curEle, colDG)

        ' Tkj and T1qd start at -1 before GetTQD, and their values are then forwarded to
        ' AddTQDCharacteristic.
        Dim Tkj As Integer = -1
        Dim T1qd As Integer = -1
        Dim ms As String = String.Empty
        Dim ckj As String = ""

        GetTQD(curEle, "", Tkj, T1qd, ms, ckj)
        Dim ismsjs As Boolean = IsMs(ms)
        ' The angle in degrees is acos(1/bongon). A factor of 2 gives acos(0.5) = 60°, and a
        ' factor of 1 gives 0°. A factor below 1 makes the argument exceed 1, and Math.Acos then
        ' returns NaN.
        Dim angle As Double = CTDbl(Math.Acos(1 / bongon) * 180 / Math.PI)

        ' The item names for the current type decide which calculations run in the loop below.
        Dim colName As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        '定义临时变量，存储定额计算结果
        Dim tmpResult As New Collection
        ' Both collections are keyed by item name. A VB Collection rejects a duplicate key, so
        ' each item name can be added only once per collection.
        Dim tmpResultQD As New Collection
        Dim ItemName As String = MemoryProperDataClass.CurType '定额名称
        Dim tmpItemName As String = String.Empty
        ' Each method setting is read twice with the same key, once for the main side and once for
        ' the QD side, so the two sides can be configured differently. The merge tests below
        ' compare their modes.
        Dim cghmethod As CalcMethod = GetMethodValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11902))
        Dim zjchmethod As CalcMethod = GetMethodValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11924))
        Dim zjcfmethod As CalcMethod = GetMethodValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11946))
        Dim zjchmode As Boolean = False
        ' zjchmode is True only when the mode equals ol99ukmDA(7274). The same string later
        ' switches on multiplication by the floor count for cghmethod.
        If zjchmethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then zjchmode = True

        Dim jljyMethod As CalcMethod = GetMethodValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11968))

        Dim cghmethodQD As CalcMethod = GetMethodQDValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11902))
        Dim zjchmethodQD As CalcMethod = GetMethodQDValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11924))
        Dim zjcfmethodQD As CalcMethod = GetMethodQDValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11946))
        Dim zjchmodeQD As Boolean = False
        If zjchmethodQD.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then zjchmodeQD = True

        Dim jljyMethodQD As CalcMethod = GetMethodQDValue(kgbOBx7BanbFa22Hp9.ol99ukmDA(11968))

        ' Item names missing from this collection are skipped. Collection.Contains checks keys, so
        ' the applied items must be stored as keys.
        Dim colApp As Collection = GetAppliedCountItem()
        Dim characteristic As String = ""
        ' The characteristic text is built in a fixed order: element characteristics, TQD
        ' characteristics, support height, then annotation. With zcHeight = 4500, the height part
        ' receives 4.5.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(Tkj, T1qd, ismsjs, ckj, characteristic)
        AddCharacteristic(kgbOBx7BanbFa22Hp9.ol99ukmDA(10018), CTDbl(zcHeight / 1000), characteristic)
        AddAnnotation(curEle, characteristic)
        For Each itemname1 As String In colName
            If colApp.Contains(itemname1) = False Then Continue For
            Dim jcj As New Collection
            ' Both results of an item start with the same characteristic and remark. The branches
            ' below may then extend either one on its own.
            Dim calcres As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}
            Dim calcresQD As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}

            ' When the rule flag is off, this item and the next three are skipped entirely and
            ' produce no entry. Only the last item still records an entry through AddResult.
            If itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12502) Then
                If PubModule.isQDDERule = False Then Continue For
                Dim formula As ArrayList = Nothing
                Dim result As ArrayList = Nothing
                ' When GetUserDefineRule returns True, one volume is computed from formula and its
                ' formula and result are copied to the QD side. Otherwise the formula list and the
                ' result list drive separate main and QD calculations.
                If GetUserDefineRule(ItemName, itemname1, formula, result) Then
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula, jlClass, jsjParam, lo, dgParam, w1, h1, calcres, itemname1)

                    calcresQD.formula = calcres.formula
                    calcresQD.result = calcres.result

                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                Else
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula, jlClass, jsjParam, lo, dgParam, w1, h1, calcres, itemname1)
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, result, jlClass, jsjParam, lo, dgParam, w2, h2, calcresQD, itemname1)
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                End If
            ElseIf itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12516) Then
                If PubModule.isQDDERule = False Then Continue For
                Dim formula1 As ArrayList = Nothing
                Dim result1 As ArrayList = Nothing
                ' The logic is the same as the previous item: one shared volume under a
                ' user-defined rule, or separate formula and result calculations otherwise.
                If GetUserDefineRule(ItemName, itemname1, formula1, result1) Then
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula1, jlClass, jsjParam, lo, dgParam, w1, h1, calcres, itemname1)
                    calcresQD.formula = calcres.formula
                    calcresQD.result = calcres.result
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                Else
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula1, jlClass, jsjParam, lo, dgParam, w1, h1, calcres, itemname1)
                    CalcBjyVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, result1, jlClass, jsjParam, lo, dgParam, w2, h2, calcresQD, itemname1)
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                End If
            ElseIf itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12534) Then
                If PubModule.isQDDERule = False Then Continue For
                Dim formula1 As ArrayList = Nothing
                Dim result1 As ArrayList = Nothing
                ' The calculation is shared only if the rule applies and every input that could
                ' make the sides differ matches: height, w/h, and all three method modes.
                If GetUserDefineRule(ItemName, itemname1, formula1, result1) AndAlso zcHeight = zcHeightQD AndAlso w1 = w2 AndAlso h1 = h2 AndAlso jljyMethod.mode = jljyMethodQD.mode AndAlso cghmethod.mode = cghmethodQD.mode AndAlso zjchmethod.mode = zjchmethodQD.mode Then
                    ' No floor-related volume is computed when the mode equals ol99ukmDA(11608).
                    ' In that case, or when zcHeight does not exceed CGCondition, calcres is added
                    ' without a formula.
                    If zjchmethod.mode <> kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                        If zcHeight > CGCondition Then
                            ' GetJLCGZJCCondition receives zcHeight and both condition lists
                            ' before ZJCCondition is tested. ior is written only by GetAddfloor.
                            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                            Dim ior As Integer = 0
                            If ZJCCondition > 0 Then
                                calcres.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, jljyMethod.mode, ior) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                                calcres.characteristic = characteristic & kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & ior & kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                            End If
                            CalcBjyCGVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula1, jlClass, jsjParam, lo, dgParam, w1, h1, jljyMethod, cghmethod, calcres, itemname1)
                            If cghmethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                                calcres.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcres.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & ior
                                ' In the multiplied mode, the per-floor result is scaled by the
                                ' floor count, and the formula is wrapped with the count appended.
                                ' For example, ior = 3 turns 12.5 into 37.5.
                                calcres.result *= ior
                            End If
                        End If
                    End If
                    ' The same calcres instance is added to both collections.
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcres, itemname1)
                Else
                    If zjchmethod.mode <> kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                        If zcHeight > CGCondition Then
                            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                            Dim ior1 As Integer = 0
                            If ZJCCondition > 0 Then
                                calcres.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, jljyMethod.mode, ior1) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                                calcres.characteristic = characteristic & kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & ior1 & kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                            End If
                            CalcBjyCGVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, formula1, jlClass, jsjParam, lo, dgParam, w1, h1, jljyMethod, cghmethod, calcres, itemname1)
                            If cghmethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                                calcres.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcres.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & ior1
                                calcres.result *= ior1
                            End If
                        End If
                    End If

                    ' The QD side repeats the floor logic with zcHeightQD, the QD methods, the
                    ' result list and w2/h2. It runs after the main side, so GetJLCGZJCCondition
                    ' is called again with zcHeightQD before ZJCCondition is tested for that side.
                    If zjchmethodQD.mode <> kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                        If zcHeightQD > CGCondition Then
                            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeightQD, CGCondition, ZJCCondition)
                            Dim ior2 As Integer = 0
                            If ZJCCondition > 0 Then
                                calcresQD.remark &= GetAddfloor(zcHeightQD, CGCondition, ZJCCondition, jljyMethodQD.mode, ior2) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                                calcresQD.characteristic = characteristic & kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & ior2 & kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
                            End If
                            CalcBjyCGVol(solidboard, sb, area, method, boardArea4, standerboard, bongon, isMultiDraw, result1, jlClass, jsjParam, lo, dgParam, w2, h2, jljyMethodQD, cghmethodQD, calcresQD, itemname1)
                            If cghmethodQD.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                                calcresQD.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcresQD.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & ior2
                                calcresQD.result *= ior2
                            End If
                        End If
                    End If

                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                End If
            ElseIf itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12556) Then
                If PubModule.isQDDERule = False Then Continue For
                Dim formula1 As ArrayList = Nothing
                Dim result1 As ArrayList = Nothing
                ' Merging here needs only the hole sizes to match, because the area calculator
                ' takes no method settings.
                If GetUserDefineRule(ItemName, itemname1, formula1, result1) AndAlso hh1 = hh2 AndAlso hw1 = hw2 Then   '要求没有定额量才取定额中量
                    CalcBjyArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, formula1, jlClass, jsjParam, lo, dgParam, hh1, hw1, calcres, itemname1)
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcres, itemname1)
                Else
                    CalcBjyArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, formula1, jlClass, jsjParam, lo, dgParam, hh1, hw1, calcres, itemname1)
                    CalcBjyArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, result1, jlClass, jsjParam, lo, dgParam, hh2, hw2, calcresQD, itemname1)
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                End If

            ElseIf itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12570) Then
                If PubModule.isQDDERule = False Then Continue For
                Dim formula1 As ArrayList = Nothing
                Dim result1 As ArrayList = Nothing
                Dim NHSqd As String = ""
                Dim NHSzc As String = ""
                ' Sharing the area needs matching heights, hole sizes and method modes, plus equal
                ' bounds, because the main side uses MinHH2/minHH4 while the QD side uses
                ' MaxHH2/maxHH4.
                If GetUserDefineRule(ItemName, itemname1, formula1, result1) AndAlso zcHeight = zcHeightQD AndAlso hh1 = hh2 AndAlso hw1 = hw2 AndAlso zjchmethod.mode = zjchmethodQD.mode AndAlso cghmethod.mode = cghmethodQD.mode AndAlso jljyMethod.mode = jljyMethodQD.mode AndAlso zjchmode = zjchmodeQD AndAlso MinHH2 = MaxHH2 AndAlso minHH4 = maxHH4 Then   '要求没有定额量才取定额中量
                    CalcBoardCGArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, Nothing, CStr(0), Nothing, CStr(0), Nothing, zcHeight, MinHH2, minHH4, formula1, jlClass, jsjParam, lo, dgParam, hh1, hw1, zjchmethod, cghmethod, jljyMethod, zjchmode, calcres, itemname1, characteristic)
                    ' The 3D check contents, formula and result are copied to the QD side so that
                    ' both collections report the same shared calculation. Only the remark
                    ' prefixes differ.
                    calcresQD.col3DCheckAddContent = calcres.col3DCheckAddContent
                    calcresQD.col3DCheckDedContent = calcres.col3DCheckDedContent
                    calcresQD.remark = NHSzc & calcres.remark
                    calcres.remark = NHSqd & calcres.remark
                    calcresQD.formula = calcres.formula
                    calcresQD.result = calcres.result
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                Else
                    CalcBoardCGArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, Nothing, CStr(0), Nothing, CStr(0), Nothing, zcHeight, MinHH2, minHH4, formula1, jlClass, jsjParam, lo, dgParam, hh1, hw1, zjchmethod, cghmethod, jljyMethod, zjchmode, calcres, itemname1, characteristic)
                    CalcBoardCGArea(solidboard, sb, area, method, len1, standerboard, bongon, isMultiDraw, boardArea1, boardAreaFace1, CStr(boardArea2), boardAreaFace2, CStr(boardArea3), boardAreaFace3, Nothing, CStr(0), Nothing, CStr(0), Nothing, zcHeightQD, MaxHH2, maxHH4, result1, jlClass, jsjParam, lo, dgParam, hh2, hw2, zjchmethodQD, cghmethodQD, jljyMethodQD, zjchmodeQD, calcresQD, itemname1, characteristic)
                    ' The prefixes are applied after each side's own calculation, so they sit in
                    ' front of whatever remark the calculator produced.
                    calcres.remark = NHSqd & calcres.remark
                    calcresQD.remark = NHSzc & calcresQD.remark
                    tmpResult.Add(calcres, itemname1)
                    tmpResultQD.Add(calcresQD, itemname1)
                End If

            ElseIf itemname1 = kgbOBx7BanbFa22Hp9.ol99ukmDA(12592) Then
                Dim tmpcolQD As New Collection
                Dim tmpcol As New Collection
                If PubModule.isQDDERule Then
                    Dim colValue As Collection = Nothing
                    Dim colValueQD As Collection = Nothing
                    ' GetItemAddValue returns flat pairs of height and key. Odd positions hold a
                    ' height and the following position holds the key for that entry's result.
                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, itemname1, kgbOBx7BanbFa22Hp9.ol99ukmDA(10018), colValue, colValueQD)
                    Dim formula1 As ArrayList = Nothing
                    Dim result1 As ArrayList = Nothing
                    If GetUserDefineRule(ItemName, itemname1, formula1, result1) AndAlso zcHeight = zcHeightQD AndAlso jljyMethod.mode = jljyMethodQD.mode AndAlso cghmethod.mode = cghmethodQD.mode AndAlso MinHH2 = MaxHH2 Then   '要求没有定额量才取定额中量
                        ' mt caches one result per height string, so a repeated height is computed
                        ' once. Later pairs with that height get a copy under their own key.
                        Dim mt As New Collection
                        If colValue.Count > 0 Then
                            ' Pairs are read with Step 2. For {"3.6","A","3.6","B"}, the first
                            ' pair computes height 3600 under key A, and the second finds "3.6" in
                            ' mt and adds a copy under key B.
                            For ii As Integer = 1 To colValue.Count Step 2
                                Dim height1 As Double
                                Dim hstr As String = colValue(ii)
                                If mt.Contains(hstr) Then
                                    calcresQD = mt.Item(colValue(ii))
                                    tmpcol.Add(calcresQD.Copy, colValue(ii + 1))
                                Else
                                    ' The height string is multiplied by 1000 to match the scale
                                    ' of zcHeight.
                                    height1 = CDbl(colValue(ii) * 1000)
                                    calcresQD = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}
                                    ' A result is computed only when the support height lies above
                                    ' this height and at or below the upper bound. With height1 =
                                    ' 3600 and MinHH2 = 6000, zcHeight = 4500 is computed, while
                                    ' zcHeight = 3000 leaves the initial empty result under that
                                    ' key.
                                    If zcHeight > height1 AndAlso zcHeight <= MinHH2 Then
                                        CalcBoardCGModule(solidboard, sb, curEle, Nothing, bongon, len1, area, method, boardAreaFace1, boardArea1, boardAreaFace2, boardArea2, boardAreaFace3, boardArea3, 0, Nothing, 0, Nothing, isMultiDraw, standerboard, True, hh1, hw1, height1, MinHH2, zcHeight, formula1, jljyMethod.mode, cghmethod.mode, itemname1, jlClass, jsjParam, lo, dgParam, calcresQD, characteristic)
                                    End If
                                    tmpcol.Add(calcresQD.Copy, colValue(ii + 1))
                                    mt.Add(calcresQD.Copy, colValue(ii))
                                End If
                            Next
                        End If

                        ' In the shared branch, the QD loop reuses mt, so a QD height already
                        ' computed by the main loop gets a copy of that result instead of a new QD
                        ' calculation.
                        If colValueQD.Count > 0 Then
                            For ii As Integer = 1 To colValueQD.Count Step 2
                                Dim height1 As Double
                                Dim hstr As String = colValueQD(ii)
                                If mt.Contains(hstr) Then
                                    calcres = mt.Item(colValueQD(ii))
                                    tmpcolQD.Add(calcres.Copy, colValueQD(ii + 1))
                                Else
                                    height1 = CDbl(colValueQD(ii) * 1000)
                                    calcres = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}
                                    If zcHeight > height1 AndAlso zcHeight <= MaxHH2 Then
                                        CalcBoardCGModule(solidboard, sb, curEle, Nothing, bongon, len1, area, method, boardAreaFace1, boardArea1, boardAreaFace2, boardArea2, boardAreaFace3, boardArea3, 0, Nothing, 0, Nothing, isMultiDraw, standerboard, True, hh2, hw2, height1, MaxHH2, zcHeightQD, result1, jljyMethod.mode, cghmethod.mode, itemname1, jlClass, jsjParam, lo, dgParam, calcres, characteristic)
                                    End If
                                    tmpcolQD.Add(calcres.Copy, colValueQD(ii + 1))
                                    mt.Add(calcres.Copy, colValueQD(ii))
                                End If
                            Next
                        End If

                        ' This item stores a nested collection of per-height results rather than a
                        ' single CalcResult, so readers of tmpResult see a collection under this
                        ' key.
                        tmpResult.Add(tmpcol, itemname1)
                        tmpResultQD.Add(tmpcolQD, itemname1)
                    Else
                        ' In the non-shared branch, each side keeps its own cache: mt for main
                        ' heights and mt1 for QD heights.
                        Dim mt As New Collection
                        If colValue.Count > 0 Then
                            For ii As Integer = 1 To colValue.Count Step 2
                                Dim height1 As Double
                                Dim hstr As String = colValue(ii)
                                If mt.Contains(hstr) Then
                                    calcresQD = mt.Item(colValue(ii))
                                    tmpcol.Add(calcresQD.Copy, colValue(ii + 1))
                                Else
                                    height1 = CDbl(colValue(ii) * 1000)
                                    calcresQD = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}
                                    If zcHeight > height1 AndAlso zcHeight <= MinHH2 Then
                                        CalcBoardCGModule(solidboard, sb, curEle, Nothing, bongon, len1, area, method, boardAreaFace1, boardArea1, boardAreaFace2, boardArea2, boardAreaFace3, boardArea3, 0, Nothing, 0, Nothing, isMultiDraw, standerboard, True, hh1, hw1, height1, zcHeight, zcHeight, formula1, jljyMethod.mode, cghmethod.mode, itemname1, jlClass, jsjParam, lo, dgParam, calcresQD, characteristic)
                                    End If
                                    tmpcol.Add(calcresQD.Copy, colValue(ii + 1))
                                    mt.Add(calcresQD.Copy, colValue(ii))
                                End If
                            Next
                        End If


                        Dim mt1 As New Collection
                        If colValueQD.Count > 0 Then
                            For ii As Integer = 1 To colValueQD.Count Step 2
                                Dim height2 As Double
                                Dim hstr1 As String = colValueQD(ii)
                                If mt1.Contains(hstr1) Then
                                    calcres = mt1.Item(colValueQD(ii))
                                    tmpcolQD.Add(calcres.Copy, colValueQD(ii + 1))
                                Else
                                    height2 = CDbl(colValueQD(ii) * 1000)
                                    calcres = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemname1)}
                                    ' The QD range test uses zcHeightQD and MaxHH2, and passes the
                                    ' QD methods and result list.
                                    If zcHeightQD > height2 AndAlso zcHeightQD <= MaxHH2 Then
                                        CalcBoardCGModule(solidboard, sb, curEle, Nothing, bongon, len1, area, method, boardAreaFace1, boardArea1, boardAreaFace2, boardArea2, boardAreaFace3, boardArea3, 0, Nothing, 0, Nothing, isMultiDraw, standerboard, True, hh2, hw2, height2, zcHeightQD, zcHeightQD, result1, jljyMethodQD.mode, cghmethodQD.mode, itemname1, jlClass, jsjParam, lo, dgParam, calcres, characteristic)
                                    End If
                                    tmpcolQD.Add(calcres.Copy, colValueQD(ii + 1))
                                    mt1.Add(calcres.Copy, colValueQD(ii))
                                End If
                            Next
                        End If
                        tmpResult.Add(tmpcol, itemname1)
                        tmpResultQD.Add(tmpcolQD, itemname1)
                    End If
                Else
                    ' With the rule flag off, AddResult records the still-empty per-height
                    ' collections for this item.
                    AddResult(tmpResult, tmpResultQD, tmpcol, tmpcolQD, itemname1)
                End If
            End If
        Next

        ' Post-processing runs only under the rule flag and in this order: each side is finished
        ' with its own mode, the two sides are combined by GetQDResult, and the QD side then goes
        ' to GetEnterpriseResult.
        If PubModule.isQDDERule Then
            GetItemResult(tmpResult, Mode.ZDYDE)
            GetItemResult(tmpResultQD, Mode.ZDYQD)
            GetQDResult(tmpResult, tmpResultQD)
            GetEnterpriseResult(tmpResultQD)
        End If

    End Sub
End Class
