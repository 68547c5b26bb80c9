' Computes net volumes for a ceiling-like solid by subtracting the volumes of intersecting
' elements selected by a list of rule names. CalcDETFVol takes a gross volume, either bottom area
' times height or the solid's own volume. It subtracts a cross volume from other ceilings and the
' volumes of structural elements, and returns the flag, solid array and 3D check-id collection
' through ByRef parameters. CalcJclDEHTTVol takes an already computed volume plus that flag, solid
' array and id collection. It subtracts a wider set of element categories. Both write remarks, a
' formula string and the result into the shared CalcResult, and finish by recording deduction
' check content.
Imports System.Math
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CptLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class BasicClass
    Inherits BaseGraphy

#Region "计算多段斜面或不规则斜面具有相同底面积和高度的贯通体普通图元扣减后体积"

    ''' <summary>
    ''' 计算TF的净体积
    ''' </summary>
    ''' <param name="tfSolid">天花solid</param>
    ''' <param name="tfBottomArea">天花底面积</param>
    ''' <param name="tfHeight">天花高度</param>
    ''' <param name="standerTf">是否算术图元</param>
    ''' <param name="tfDedSet">天花图元扣减设置</param>
    ''' <param name="tfInterCat">天花被扣减类型设置</param>
    ''' <param name="arrRule">具体构件类型集合</param>
    ''' <param name="calcResult">计算结果集</param>
    '''<param name="isDESubTF">扣除是否为细天花按此条件判断</param>
    '''<param name="crossTFSolids"> 相交构件 </param >
    '''<param name="col3DCheckId">立体相交检查Id</param >
    ''' <param name="countItem">构件所属分组名称</param>
    ''' <returns>天花净体积</returns>
    Protected Function CalcDETFVol(ByVal tfSolid As Solid, ByVal tfBottomArea As Double, ByVal tfHeight As Double,
                                    standerTf As Boolean,
                                    ByVal tfDedSet As TFDeductionSetting, ByVal tfInterCat As TFIntersectCategory,
                                    ByVal arrRule As ArrayList, ByRef calcResult As CalcResult,
                                    ByRef isDESubTF As Boolean, ByRef crossTFSolids() As Solid,
                                    ByRef col3DCheckId As Collection, ByVal countItem As String) As Double
        ' Running net volume in cubic metres; it stays 0 only if neither branch below assigns it.
        Dim TFVol As Double = 0
        Dim outerCount As Single = 0
        Dim inCount As Double = 0
        Dim floorEle As Element = Nothing
        ' The element being calculated is read from the shared curEle field of the class.
        Dim curFloor As Element = Me.curEle
        ' floorEle starts as Nothing and is passed with the counters to GetFoundationTfParam.
        ' Whatever it holds afterwards is used for the remark and as the reference element in
        ' every FilterHTTIntersectElement call below.
        GetFoundationTfParam(curFloor, outerCount, inCount, floorEle)
        ' Each remark line is appended with a carriage return (ChrW(13)) as separator, so the
        ' remark grows across calls on the same CalcResult.
        calcResult.remark &= GetKCKWXS() & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetWTFHW(tfHeight) & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetWTJX() & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetTRLB(floorEle) & Global.Microsoft.VisualBasic.ChrW(13)


        ' The caller's collection is replaced rather than appended to, so check ids from any
        ' earlier calculation are dropped. The cross-volume and intersection routines below then
        ' fill this new collection.
        col3DCheckId = New Collection()

        ' lowerTF decides whether the ceiling cross volume is computed at all; with no matching
        ' rule tfCrossVol stays 0.
        Dim lowerTF As Boolean = False
        Dim tfCrossVol As Double = 0

        ' Holds one filtered collection per structural category; categories whose rule is absent
        ' keep the default values of FoundationInterElem.
        Dim tfIntersectElem As New FoundationInterElem()

        ' Set only by the first rule group below; its negation is passed to GetTFCrossVolume.
        Dim standerTfFlag As Boolean = False ' 算术天花 判断用


        ' A Nothing or empty rule list skips every category, so only the gross volume remains,
        ' minus whatever GetHTTCrossVolume returns for an empty FoundationInterElem.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim judgement As New Judgement()

            ' Any one of these four rule names turns on the cross-volume step, marks the deduction
            ' as being against thin ceilings and sets standerTfFlag.
            If arrRule.Contains(ChrW(19748) & ChrW(27169) & ChrW(22411) & ChrW(21644) & ChrW(19979) & ChrW(20811) & ChrW(30784)) OrElse arrRule.Contains(ChrW(19979) & ChrW(20811) & ChrW(30784) & ChrW(21040) & ChrW(22825) & ChrW(33457)) OrElse arrRule.Contains(ChrW(19748) & ChrW(27169) & ChrW(22411) & ChrW(21644) & ChrW(32447) & ChrW(33457) & ChrW(19982) & ChrW(22825) & ChrW(33457)) OrElse arrRule.Contains(ChrW(24102) & ChrW(21442) & ChrW(27169) & ChrW(22411) & ChrW(19979) & ChrW(28151) & ChrW(26463) & ChrW(24035) & ChrW(22704)) Then
                ' 所有模型与下吊天花交集，下吊到吊顶，模型与细吊天花，带参模型与下水天花交集
                lowerTF = True
                ' isDESubTF is only ever set to True here, never reset. A caller's initial True
                ' survives even when no rule matches.
                isDESubTF = True
                ' With this flag set, GetTFCrossVolume receives False as its sixth argument;
                ' otherwise it receives True.
                standerTfFlag = True ' 算术天花
            End If
            ' 柱围裙 20170319
            If arrRule.Contains(ChrW(24102) & ChrW(21442) & ChrW(27169) & ChrW(22411) & ChrW(19982) & ChrW(22825) & ChrW(33457) & ChrW(20132) & ChrW(38598)) Then ' 包裹模型与天花交集
                ' This rule enables the cross-volume step and the thin-ceiling flag but leaves
                ' standerTfFlag unchanged.
                lowerTF = True
                isDESubTF = True
            End If

            ' Each category rule filters the matching class-level element collection against the
            ' current element and floorEle, and stores only the elements that pass.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26694) & ChrW(26550) & ChrW(26609)) Then
                tfIntersectElem.colInterKJZ = FilterHTTIntersectElement(curEle, floorEle, colKJZ)
            End If

            ' Same pattern for the colQZ collection.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22681)) Then
                tfIntersectElem.colInterQZ = FilterHTTIntersectElement(curEle, floorEle, colQZ)
            End If

            ' Same pattern for the colGirder collection.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(24037) & ChrW(23383) & ChrW(38035)) Then
                tfIntersectElem.colInterGirder = FilterHTTIntersectElement(curEle, floorEle, colGirder)
            End If

            ' Same pattern for the colLL collection.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26753) & ChrW(22402)) Then
                tfIntersectElem.colInterLL = FilterHTTIntersectElement(curEle, floorEle, colLL)
            End If

            ' Same pattern for the colTQ collection.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609)) Then
                tfIntersectElem.colInterTQ = FilterHTTIntersectElement(curEle, floorEle, colTQ)
            End If

            ' Same pattern for the colXJB collection; this is the last of the six categories this
            ' method subtracts.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628)) Then
                tfIntersectElem.colInterXJB = FilterHTTIntersectElement(curEle, floorEle, colXJB)
            End If

        End If

        ' crosstfelemarr 扣减天花相交天花集合
        If lowerTF Then
            '计算天板交区的交集体积
            tfCrossVol = GetTFCrossVolume(PubModule.m_doc, PubModule.m_app, tfSolid, tfInterCat, tfDedSet, Not standerTfFlag, crossTFSolids, col3DCheckId)   '获取天花Solid与地梁的交集

        End If


        '扣减普通实体集合中各种图元体积集合

        Dim tfIntersectVol As VolumeModuleInfo = GetHTTCrossVolume(tfSolid, Nothing, tfIntersectElem, col3DCheckId, countItem)


        ' With standerTf the gross volume is computed arithmetically. For example, an area of
        ' 2,000,000 mm² times a height of 500 mm, divided by 1000 three times, gives 1.0 m³.
        If standerTf Then
            ' The formula string mirrors the subtraction below term by term. tfCrossVol is scaled
            ' to cubic metres, while the intersection volumes are printed as returned.
            calcResult.formula = (ChrW(21367) & ChrW(12304) & CTDbl(tfBottomArea / 1000 / 1000) &
                        ChrW(12305) & ChrW(215) & ChrW(12304) & CTDbl(tfHeight / 1000) &
                        ChrW(12305)) & ChrW(8722) & ChrW(221) & ChrW(12304) & CTDbl(tfCrossVol / 1000 / 1000 / 1000) &
                        ChrW(12305) & ChrW(8722) & ChrW(19977) & ChrW(21871) & ChrW(37325) & "[" & CTDbl(tfIntersectVol.interKJZVol) &
                        ChrW(8722) & ChrW(22681) & "[" & CTDbl(tfIntersectVol.interQZVol) &
                        ChrW(8722) & ChrW(24037) & ChrW(23383) & ChrW(38035) & "[" & CTDbl(tfIntersectVol.interGirderVol) &
                        ChrW(8722) & ChrW(26753) & ChrW(22402) & "[" & CTDbl(tfIntersectVol.interLLVol) &
                        ChrW(8722) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609) & "[" & CTDbl(tfIntersectVol.interTQVol) &
                        ChrW(8722) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628) & "[" & CTDbl(tfIntersectVol.interXJBVol)
            ' 增加细吊天花扣减
            TFVol = tfBottomArea * tfHeight / 1000 / 1000 / 1000 - tfCrossVol / 1000 / 1000 / 1000 - tfIntersectVol.interKJZVol - tfIntersectVol.interQZVol - tfIntersectVol.interGirderVol - tfIntersectVol.interLLVol - tfIntersectVol.interTQVol - tfIntersectVol.interXJBVol
            ' The intersection volumes from GetHTTCrossVolume are subtracted without scaling, so
            ' they are taken as already in the result unit.
            calcResult.result = TFVol
        Else

            '  算法描述
            '  利用天花solid的体积，减去与各种图元的交集体积，减去本层的地梁实体与天花实体的交集体积
            '  减去与地梁实体叠加的实体（地梁实体与其他实体叠加）的交集体积

            Dim tfSolidVol As Double = 0
            ' A Nothing solid leaves the gross volume at 0, so the result is driven only by the
            ' subtractions and then clamped.
            If Not tfSolid Is Nothing Then
                ' Revit reports solid volume in cubic feet; multiplying by 0.3048 three times
                ' gives cubic metres. For example, 10 ft³ becomes about 0.2832 m³.
                tfSolidVol = tfSolid.Volume * 0.3048 * 0.3048 * 0.3048
            End If

            ' IsVarySlopTF is class state that chooses between the two formula branches below;
            ' both start from the solid volume.
            If IsVarySlopTF Then
                calcResult.formula = (ChrW(24102) & ChrW(21547) & ChrW(22826) & ChrW(25240) & ChrW(38754) & ChrW(40) & ChrW(40) & CTDbl(tfSolidVol) &
                            ChrW(8722) & ChrW(221) & ChrW(12304) & CTDbl(tfCrossVol / 1000 / 1000 / 1000) &
                            ChrW(12305) & ChrW(8722) & ChrW(19977) & ChrW(21871) & ChrW(37325) & "[" & CTDbl(tfIntersectVol.interKJZVol) &
                            ChrW(8722) & ChrW(22681) & "[" & CTDbl(tfIntersectVol.interQZVol) &
                            ChrW(8722) & ChrW(24037) & ChrW(23383) & ChrW(38035) & "[" & CTDbl(tfIntersectVol.interGirderVol) &
                            ChrW(8722) & ChrW(26753) & ChrW(22402) & "[" & CTDbl(tfIntersectVol.interLLVol) &
                            ChrW(8722) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609) & "[" & CTDbl(tfIntersectVol.interTQVol) &
                            ChrW(8722) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628) & "[" & CTDbl(tfIntersectVol.interXJBVol))
                ' 增加细吊天花扣减
                TFVol = tfSolidVol - tfCrossVol / 1000 / 1000 / 1000 - tfIntersectVol.interKJZVol - tfIntersectVol.interQZVol - tfIntersectVol.interGirderVol - tfIntersectVol.interLLVol - tfIntersectVol.interTQVol - tfIntersectVol.interXJBVol
                ' Stores the unclamped value; the clamp to zero further down only changes the
                ' returned value.
                calcResult.result = TFVol
            Else
                ' Same subtraction order as the other branch: cross volume first, then the six
                ' structural categories.
                calcResult.formula = (ChrW(24102) & ChrW(21547) & ChrW(22826) & ChrW(25240) & ChrW(38754) & ChrW(40) & ChrW(40) & CTDbl(tfSolidVol) &
                        ChrW(8722) & ChrW(221) & ChrW(12304) & CTDbl(tfCrossVol / 1000 / 1000 / 1000) &
                        ChrW(12305) & ChrW(8722) & ChrW(19977) & ChrW(21871) & ChrW(37325) & "[" & CTDbl(tfIntersectVol.interKJZVol) &
                        ChrW(8722) & ChrW(22681) & "[" & CTDbl(tfIntersectVol.interQZVol) &
                        ChrW(8722) & ChrW(24037) & ChrW(23383) & ChrW(38035) & "[" & CTDbl(tfIntersectVol.interGirderVol) &
                        ChrW(8722) & ChrW(26753) & ChrW(22402) & "[" & CTDbl(tfIntersectVol.interLLVol) &
                        ChrW(8722) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609) & "[" & CTDbl(tfIntersectVol.interTQVol) &
                        ChrW(8722) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628) & "[" & CTDbl(tfIntersectVol.interXJBVol))
                ' 增加细吊天花扣减
                TFVol = tfSolidVol - tfCrossVol / 1000 / 1000 / 1000 - tfIntersectVol.interKJZVol - tfIntersectVol.interQZVol - tfIntersectVol.interGirderVol - tfIntersectVol.interLLVol - tfIntersectVol.interTQVol - tfIntersectVol.interXJBVol
                ' Stores the unclamped value, as in the branch above.
                calcResult.result = TFVol
            End If

        End If

        ' Only the returned volume is clamped at zero; calcResult.result keeps the value set
        ' above.
        If TFVol < 0 Then
            TFVol = 0
        End If
        ' Runs after all intersections so the check collection holds every id collected by both
        ' the cross-volume step and the intersection step.
        GetDedectionsCheckContent(tfSolid, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)


        ' Callers can pass this value to CalcJclDEHTTVol as calculatedDETFVol.
        Return TFVol

    End Function
#End Region

#Region "计算多段斜面或不规则斜面具有相同底面积和高度的JCL贯通体普通图元扣减后体积"

    ''' <summary>
    ''' 计算JCL的净体积
    ''' </summary>
    ''' <param name="tfElem">天花图元</param>
    ''' <param name="calculatedDETFVol">已在CalcDETFVol中计算过的并扣减扣减天花的体积</param>
    ''' <param name="tfSolid">天花solid</param>
    ''' <param name="tfHeight">天花高度</param>
    ''' <param name="tfDedSet">天花图元扣减设置</param>
    ''' <param name="tfInterCat">天花被扣减类型设置</param>
    ''' <param name="arrRule">具体构件类型集合</param>
    ''' <param name="calcResult">计算结果集</param>
    '''<param name="isDESubTF">扣除是否为细天花按此条件判断 </param>
    '''<param name="crossTFSolids"> 相交构件 </param >
    '''<param name="coltf3DCheckId">立体相交检查Id</param >
    ''' <param name="countItem">构件所属分组名称</param>
    ''' <returns>天花净体积</returns>
    ''' <remarks></remarks>
    Protected Function CalcJclDEHTTVol(ByVal tfElem As Element, ByVal calculatedDETFVol As Double, ByVal tfSolid As Solid, ByVal tfHeight As Double,
                                       ByVal tfDedSet As TFDeductionSetting, ByVal tfInterCat As TFIntersectCategory,
                                       ByVal arrRule As ArrayList, ByVal mode As String, ByVal isDESubTF As Boolean,
                                       crossTFSolids() As Solid, ByVal coltf3DCheckId As Collection,
                                       ByRef calcResult As CalcResult, ByVal countItem As String) As Double

        ' Same four remark lines as CalcDETFVol, except the last uses tfElem instead of the floor
        ' element found by GetFoundationTfParam.
        calcResult.remark &= GetKCKWXS() & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetWTFHW(tfHeight) & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetWTJX() & Global.Microsoft.VisualBasic.ChrW(13)
        calcResult.remark &= GetTRLB(tfElem) & Global.Microsoft.VisualBasic.ChrW(13)

        ' Remains Nothing unless the cross-ceiling condition below holds; it is then passed to
        ' both the cross-volume and the intersection routines.
        Dim crosssolids() As Solid = Nothing
        Dim tfInterElem As New FoundationInterElem()
        Dim lowerTF As Boolean = False
        Dim tfCrossVol As Double = 0

        ' A local collection, unlike CalcDETFVol's ByRef one, so the ids gathered here reach only
        ' GetDedectionsCheckContent at the end.
        Dim col3DCheckId As New Collection()

        ' Judgement is used below to decide whether the current element itself belongs in its own
        ' category's intersection collection.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim judgement As New Judgement()
            ' An incoming isDESubTF of True also enables this path, so the solids produced by
            ' CalcDETFVol are reused.
            If arrRule.Contains(ChrW(19748) & ChrW(27169) & ChrW(22411) & ChrW(21644) & ChrW(19979) & ChrW(20811) & ChrW(30784)) OrElse isDESubTF Then
                crosssolids = crossTFSolids
                lowerTF = True

            End If
            ' Every category here filters its class-level collection against curEle and tfElem
            ' rather than a floor element.
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26609) & ChrW(38388)) Then
                tfInterElem.colInterZJ = FilterHTTIntersectElement(curEle, tfElem, colZJ)
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(38376) & ChrW(20307)) Then
                ' When the current type belongs to this category, curEle is added to its own
                ' intersection collection after filtering.
                tfInterElem.colInterMtj = FilterHTTIntersectElement(curEle, tfElem, colMtj)
                ' The type check reads the shared MemoryProperDataClass.CurType, as do the similar
                ' checks below.
                If judgement.IsFBJC(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterMtj.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(25246) & ChrW(38236) & ChrW(32447)) OrElse arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(25439) & ChrW(29275) & ChrW(32447)) Then
                ' Either of the two rule names fills the same colInterDLJC collection.
                tfInterElem.colInterDLJC = FilterHTTIntersectElement(curEle, tfElem, colDLJC)
                If judgement.IsDLJC(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterDLJC.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(30932) & ChrW(22402)) Then
                ' Same filter-then-self-add pattern, using IsZD.
                tfInterElem.colInterZD = FilterHTTIntersectElement(curEle, tfElem, colZD)
                If judgement.IsZD(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterZD.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(27927) & ChrW(21475) & ChrW(36793) & ChrW(22635) & ChrW(22681)) Then
                ' No self-add for this category; only filtered elements are used.
                tfInterElem.colInterPole = FilterHTTIntersectElement(curEle, tfElem, colPole)
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26550) & ChrW(31354) & ChrW(26495)) Then

                ' Same filter-then-self-add pattern, using IsJSJ.
                tfInterElem.colInterJSJ = FilterHTTIntersectElement(curEle, tfElem, colJSJ)
                tfInterElem.colInterJSJ = FilterHTTIntersectElement(curEle, tfElem, colJSJ)
                If judgement.IsJSJ(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterJSJ.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(74) & ChrW(67) & ChrW(76)) Then
                ' Same filter-then-self-add pattern, using IsJCL.
                tfInterElem.colInterJCL = FilterHTTIntersectElement(curEle, tfElem, colJCL)
                If judgement.IsJCL(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterJCL.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(25387) & ChrW(36896) & ChrW(22280)) OrElse arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22320) & ChrW(33050) & ChrW(27880) & ChrW(21322) & ChrW(22280) & ChrW(25991) & ChrW(21270) & ChrW(22681)) Then
                ' Either rule name fills colInterTXJC; self-add uses IsTXJC.
                tfInterElem.colInterTXJC = FilterHTTIntersectElement(curEle, tfElem, colTXJC)
                If judgement.IsTXJC(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterTXJC.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26694) & ChrW(26550) & ChrW(26609)) Then
                ' The six structural categories follow the same filtering as in CalcDETFVol, but
                ' against tfElem.
                tfInterElem.colInterKJZ = FilterHTTIntersectElement(curEle, tfElem, colKJZ)

            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22681)) Then
                ' Filtered wall-category elements only.
                tfInterElem.colInterQZ = FilterHTTIntersectElement(curEle, tfElem, colQZ)

            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(24037) & ChrW(23383) & ChrW(38035)) Then
                ' Filtered girder-category elements only.
                tfInterElem.colInterGirder = FilterHTTIntersectElement(curEle, tfElem, colGirder)

            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(26753) & ChrW(22402)) Then
                ' Filtered colLL elements only.
                tfInterElem.colInterLL = FilterHTTIntersectElement(curEle, tfElem, colLL)

            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609)) Then
                tfInterElem.colInterTQ = FilterHTTIntersectElement(curEle, tfElem, colTQ)
                ' Unlike CalcDETFVol, this category also adds curEle when the type check passes.
                If judgement.IsTWall(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterTQ.Add(curEle)
                End If
            End If

            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628)) Then
                tfInterElem.colInterXJB = FilterHTTIntersectElement(curEle, tfElem, colXJB)
                ' Self-add here uses IsXJB.
                If judgement.IsXJB(MemoryProperDataClass.CurType) Then
                    tfInterElem.colInterXJB.Add(curEle)
                End If
            End If
            '-----------------------------踢脚板dc1-------------------------------
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(36338) & ChrW(33050) & ChrW(26495)) Then
                ' Filtered colDc1 elements feed interDcVol in the total.
                tfInterElem.colInterDC1 = FilterHTTIntersectElement(curEle, tfElem, colDc1)
            End If
            '--------------------------------------------------------------------------
            If arrRule.Contains(ChrW(26500) & ChrW(20214) & ChrW(95) & ChrW(24102) & ChrW(21442) & ChrW(27169) & ChrW(22411)) Then
                ' Filtered colZM1 elements feed interZMVol, the last term of the total.
                tfInterElem.colInterZM1 = FilterHTTIntersectElement(curEle, tfElem, colZM1)
            End If
            '--------------------------------------------------------------------------
        End If

        ' crosstfelemarr 扣减天花相交天花集合
        If lowerTF AndAlso Not isDESubTF Then
            '计算天板交区的交集体积
            tfCrossVol = GetJCLTFCrossVolume(PubModule.m_doc, PubModule.m_app, tfSolid, tfInterCat, tfDedSet, False, mode, crosssolids, col3DCheckId)   '获取天花Solid与地梁的交集
        ElseIf isDESubTF Then
            ' When isDESubTF is True, no new cross volume is computed and tfCrossVol stays 0.
            ' Instead, the ids collected by CalcDETFVol are merged into the local collection, so
            ' coltf3DCheckId must not be Nothing in that case.
            For Each idValue As Integer In coltf3DCheckId
                ' Each id is stored with its own text as the key, and Contains looks up by key, so
                ' ids already present are skipped.
                If Not col3DCheckId.Contains(idValue) Then
                    col3DCheckId.Add(idValue, idValue.ToString)
                End If
            Next
        End If

        ' crosssolids is forwarded here so intersection volumes can take the reused ceiling solids
        ' into account.
        Dim tfIntersectVol As VolumeModuleInfo = GetHTTCrossVolume(tfSolid, crosssolids, tfInterElem, col3DCheckId, countItem)

        ' The formula opens with "∑" and the previously computed volume, followed by one bracketed
        ' term for each subtracted category in the order of the total below.
        calcResult.formula = "∑" & "[" & CTDbl(calculatedDETFVol) &
                             ChrW(8722) & ChrW(221) & ChrW(12304) & CTDbl(tfCrossVol / 1000 / 1000 / 1000) &
                             ChrW(12305) & ChrW(8722) & ChrW(26609) & ChrW(38388) & "[" & CTDbl(tfIntersectVol.interZJVol) &
                             ChrW(8722) & ChrW(38376) & ChrW(20307) & "[" & CTDbl(tfIntersectVol.interMtjVol) &
                             ChrW(8722) & ChrW(25246) & ChrW(38236) & ChrW(32447) & ChrW(12298) & ChrW(25439) & ChrW(29275) & ChrW(32447) & "[" & CTDbl(tfIntersectVol.interDlctVol) &
                             ChrW(8722) & ChrW(30932) & ChrW(22402) & "[" & CTDbl(tfIntersectVol.interZDVol) &
                             ChrW(8722) & ChrW(27927) & ChrW(21475) & ChrW(36793) & ChrW(22635) & ChrW(22681) & "[" & CTDbl(tfIntersectVol.interPoleVol) &
                             ChrW(8722) & ChrW(26550) & ChrW(31354) & ChrW(26495) & "[" & CTDbl(tfIntersectVol.interJsjVol) &
                             ChrW(8722) & ChrW(74) & ChrW(67) & ChrW(76) & "[" & CTDbl(tfIntersectVol.interJCLVol) &
                             ChrW(8722) & ChrW(25387) & ChrW(36896) & ChrW(22280) & "[" & CTDbl(tfIntersectVol.interTXJCVol) &
                             ChrW(8722) & ChrW(26694) & ChrW(26550) & ChrW(26609) & "[" & CTDbl(tfIntersectVol.interKJZVol) &
                             ChrW(8722) & ChrW(22681) & "[" & CTDbl(tfIntersectVol.interQZVol) &
                             ChrW(8722) & ChrW(24037) & ChrW(23383) & ChrW(38035) & "[" & CTDbl(tfIntersectVol.interGirderVol) &
                             ChrW(8722) & ChrW(26753) & ChrW(22402) & "[" & CTDbl(tfIntersectVol.interLLVol) &
                             ChrW(8722) & ChrW(22825) & ChrW(26830) & ChrW(38065) & ChrW(31609) & "[" & CTDbl(tfIntersectVol.interTQVol) &
                             ChrW(8722) & ChrW(22320) & ChrW(33050) & ChrW(34746) & ChrW(26628) & "[" & CTDbl(tfIntersectVol.interXJBVol) &
                             ChrW(8722) & ChrW(241) & "(" & CTDbl(tfIntersectVol.interDcVol) &
                             ChrW(8722) & ChrW(21345) & "M" & CTDbl(tfIntersectVol.interZMVol)

        ' The subtraction takes the cross volume in cubic metres, then the six structural volumes,
        ' then the ten other categories as one grouped sum. For example, 1.2 − 0 − 0.1 (KJZ) −
        ' 0.05 (ZJ), with all others 0, gives 1.05.
        Dim tfJCLVol As Double = calculatedDETFVol - tfCrossVol / 1000 / 1000 / 1000 - tfIntersectVol.interKJZVol - tfIntersectVol.interQZVol - tfIntersectVol.interGirderVol - tfIntersectVol.interLLVol - tfIntersectVol.interTQVol - tfIntersectVol.interXJBVol - (tfIntersectVol.interZJVol + tfIntersectVol.interMtjVol + tfIntersectVol.interDlctVol + tfIntersectVol.interZDVol + tfIntersectVol.interPoleVol + tfIntersectVol.interJsjVol + tfIntersectVol.interJCLVol + tfIntersectVol.interTXJCVol + tfIntersectVol.interDcVol + tfIntersectVol.interZMVol)
        ' Stored before the clamp, so a negative total stays visible in calcResult.result.
        calcResult.result = tfJCLVol
        ' The returned volume is never negative.
        If tfJCLVol < 0 Then
            tfJCLVol = 0
        End If

        ' Records check content using only the locally collected ids, including any merged from
        ' CalcDETFVol.
        GetDedectionsCheckContent(tfSolid, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)

        Return tfJCLVol
    End Function
#End Region


End Class
