' Computes every applicable quantity for one girder element, curEle, inside the partial
' GriderClass that inherits BaseGraphy. A girder that fails IsRect, or is flagged by isCalcSlope,
' IsSlopeArc, IsNotLineCpt or IsNotMidLineCpt, is handed to CalcPolygonKJL. For every other
' girder, the geometry, rule thresholds and method settings are gathered once. The code then loops
' over the class names that are both counted and applied. Each class name yields a pair of
' CalcResult objects: jgs (user rule list, plain method settings, zcHeight) goes into clResult,
' and jgs2 (base-parameter rule list, QD method settings, zcHeightQD) goes into clResultModify.
' Under isQDDERule both collections are then reduced by GetItemResult, GetQDResult and
' GetEnterpriseResult.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports ComponentLib.DrawingLib
Imports CPTCalc.CalcGeometry2D
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcModel
Imports CPTCalc.CalcOpenings
Imports CPTCalc.ComponentCpt
Imports CPTCalc.ComponentCurve
Imports CPTCalc.ComponentMat
Imports CPTCalc.ComponentRebar
Imports CPTCalc.ComponentTunnel
Imports CPTCalc.CurMethodRelated
Imports CPTCalc.DMCalcResultClass
Imports CPTCalc.ModCalcVol
Imports CPTCalc.MonomerClass
Imports CPTCalc.SingleCptCalc
Imports CptLib
Imports ElevationLib
Imports Func
Imports GraphicsMathLib
Imports LockClass
Imports RevitLib
Imports RevitLib.RevitDB
Imports CPTCalc.CalcModel_NewRuleFuncs
Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "[梁]计算"
    ''' <summary>
    ''' Reads class state instead of parameters. curEle, CurGraphy, GriderMidLine, width, height,
    ''' zcHeight, zcHeightQD, zcDownHeight, floorParam and the colGirder, colTwall, colFloor,
    ''' colKQZ, colTYTG, colYX and colLJY collections must already describe the current girder.
    ''' Apart from isCalcSlope, none of them is assigned here. The method has no return value. Its
    ''' results reach the rest of the program through the reducers called at the very end, and those
    ''' run only when PubModule.isQDDERule is set.
    ''' </summary>
    Private Sub CalcKJL()

        ' Carries the volume found in the KeyStrings.高规损耗体积 case over to the later KeyStrings.工程量
        ' case. It stays 0, and the 工程量 case then stores nothing, unless 高规损耗体积 was processed
        ' earlier in the same pass over classCounts.
        Dim resultVal As Double = 0

        CalcGeometry3D.GetSolids(curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
        ' The code treats girderXs as the reciprocal of the cosine of the girder's slope, because
        ' slopeAgl below is Math.Acos(1 / girderXs). The same value is also passed unrounded to
        ' the volume calculators and, through CInt, to the area calculators.
        Dim girderXs As Double = GetGirderXS(CurGraphy, curEle)

        ' isCalcSlope is a class-level flag. It is set here and read at once by the guard below,
        ' so it must be assigned before that test rather than after it.
        isCalcSlope = isCalcPolygon(curEle, girderXs, colGirder)

#Region " 第一步 获取参数值 "

        ' Any one of these five conditions sends the whole girder to CalcPolygonKJL and leaves
        ' this method. Everything after this point can therefore assume a girder that passed
        ' IsRect and is not flagged as slope, slope-arc or non-line.
        If Not IsRect _
            OrElse isCalcSlope _
            OrElse IsSlopeArc _
            OrElse IsNotLineCpt _
            OrElse IsNotMidLineCpt _
            Then
            CalcPolygonKJL()
            Exit Sub
        End If

        ' Converts girderXs back to an angle in degrees. For example, girderXs = 1 gives Acos(1) =
        ' 0 degrees, and girderXs = 2 gives Acos(0.5), about 1.0472 rad, which becomes 60 degrees.
        ' The angle feeds GetBigBiasInstanceRemark in many cases and is written into the
        ' characteristic string.
        Dim slopeAgl = Math.Acos(1 / girderXs) * 180 / Math.PI
        Dim tb1, tb2, tb3 As Collection
        tb1 = New Collection
        tb2 = New Collection
        tb3 = New Collection

#Region " 长宽高 "

        ' Collects the walls crossing the girder ends from colTwall. Every volume and area
        ' calculator in the loop below receives this collection for its end deductions.
        Dim girderEndTwallColl = GetGirderEndCrossWall(curEle, colTwall)

#Region " 获取高度限定值 "

        ' Integer.MaxValue works as a "no limit" sentinel. If GetConditionValue leaves a value
        ' untouched, tests such as zcHeight > minHeight never fire for a real girder, and tests
        ' such as zcHeight <= minHeight always pass. The first out value pairs with jgs and the
        ' second with jgs2 throughout the loop.
        Dim minHeight As Double = Integer.MaxValue
        Dim maxHeight As Double = Integer.MaxValue
        Dim fomula = KeyStrings.高度
        GetConditionValue(fomula, minHeight, maxHeight)

#End Region

#Region " 获取加减后的高度限定值 "

        ' This second pair comes from the same KeyStrings.高度 condition. It is read only by the
        ' cases that take a *_add threshold: 模板超规工程量, 后浇带模板面积, 后浇带钢结构 and 弧形梁模板工程量. minHeight_add
        ' goes with jgs and maxHeight_add with jgs2.
        Dim minHeight_add As Double = Integer.MaxValue
        Dim maxHeight_add As Double = Integer.MaxValue
        GetConditionValue(fomula, minHeight_add, maxHeight_add)

#End Region

#Region " 获取厚度限定值 "

        ' The depth limits are compared with gjhdhj, the thickest board found further down, not
        ' with width. minDepth gates jgs and maxDepth gates jgs2.
        Dim minDepth As Double = Integer.MaxValue
        Dim maxDepth As Double = Integer.MaxValue
        Dim fomula2 = KeyStrings.宽度

        GetConditionValue(fomula2, minDepth, maxDepth)
#End Region

#Region " 获取面积限定值 "

        ' The area limits are compared with width * height in the threshold tests. That is why
        ' they are scaled by 1000 twice further down, once for each dimension.
        Dim minArea As Double = Integer.MaxValue
        Dim maxArea As Double = Integer.MaxValue
        Dim fomula3 = KeyStrings.面积

        GetConditionValue(fomula3, minArea, maxArea)
#End Region

#End Region

        Dim fomula6 = ""
        Dim isMinHeight = False
        Dim isMinDepth = False
        ' The formula passed here is empty. isMinHeight and isMinDepth start False and later act
        ' as extra OR triggers in the threshold tests: isMinHeight on the jgs side and isMinDepth
        ' on the jgs2 side. When 草稿区 mode applies, they are forced back to False.
        GetSizeConditionValue(fomula6, height, width, isMinHeight, isMinDepth)

        ' The limits arrive in metres and are turned into millimetres so they can be compared with
        ' zcHeight and gjhdhj. For example, 0.6 becomes 600. The result is rounded to 4 decimals,
        ' away from zero, to drop floating-point noise such as 599.99999999. An untouched
        ' Integer.MaxValue becomes 2147483647000, which is still far above any height.
        minHeight = Math.Round(minHeight * 1000, 4, MidpointRounding.AwayFromZero)
        maxHeight = Math.Round(maxHeight * 1000, 4, MidpointRounding.AwayFromZero)
        minHeight_add = Math.Round(minHeight_add * 1000, 4, MidpointRounding.AwayFromZero)
        maxHeight_add = Math.Round(maxHeight_add * 1000, 4, MidpointRounding.AwayFromZero)
        minDepth = Math.Round(minDepth * 1000, 4, MidpointRounding.AwayFromZero)
        maxDepth = Math.Round(maxDepth * 1000, 4, MidpointRounding.AwayFromZero)
        ' An area limit in square metres becomes square millimetres, so 0.5 becomes 500000. A 300
        ' × 600 section (180000) then passes the test width * height <= minArea and does not
        ' trigger width * height > minArea.
        minArea = Math.Round(minArea * 1000 * 1000, 4, MidpointRounding.AwayFromZero)
        maxArea = Math.Round(maxArea * 1000 * 1000, 4, MidpointRounding.AwayFromZero)

        Dim isRule = PubModule.IsUserDefineRule

#Region " 是否规则变化高度计算 "

        Dim hjld = 0.0
        Dim hjcm = 0.0
        Dim hrcz = 0.0
        Dim hrmcd = 0.0
        Dim zrab = 0.0
        Dim poleAddColl As New Collection
        Dim poleDedColl As New Collection

        ' Fills the hjld, hjcm, hrcz, hrmcd and zrab values and the two pole collections, using
        ' colKQZ, colTwall, PubModule.CGCondition and zcDownHeight. Of these, zrab, hrmcd and
        ' poleDedColl are later passed to CalcKjlTopArea in the KeyStrings.上翻出头 case.
        CalcModulePoleArea(curEle, colKQZ, colTwall, False, PubModule.CGCondition, zcDownHeight,
                           hjld, hjcm, hrcz, hrmcd, zrab, poleAddColl, poleDedColl)
#End Region

#Region " 是否自定义计算 "
        If PubModule.IsUserDefineRule Then

        End If

        If PubModule.IsUserDefineRule Then

        End If

        AddParam(tb2, tb1)
#End Region

#Region "    求接个数（以自己为接个数）     "

        AddParam(tb3, tb1)

        Dim _items As Collection = Nothing

        Dim jgds, jgds2 As ElementArray
        jgds = New ElementArray
        jgds2 = New ElementArray

        Dim iIsYes = PubModule.IsUserDefineRule

        Dim jgsjshd As Double = 0

        Dim iIsYes2 = PubModule.IsUserDefineRule

        AddParam(tb1, _items)
#End Region

        Dim _items2 As Collection = Nothing

        Dim jjd As Double = 0
        If PubModule.IsUserDefineRule Then

        End If
        AddParam(tb2, _items2)


#Region " 计算梁面积 "

        ' Builds the area object from curEle and GriderMidLine. mjjsblock is handed to
        ' GetGirderThickestBoard and to every volume calculator: CalcKJLVol, CalcGirderCGVol and
        ' CalcKjlLtVol.
        Dim mjjsblock = BaseGraphy.ConstructGirderAreaObj(curEle, GriderMidLine, True)

        If Not IsDLL(curEle) AndAlso GriderMidLine IsNot Nothing Then
            If PubModule.IsUserDefineRule Then

            End If
        End If

        Dim jcmjxs As Double = 0
        ' 获取模板最宽的厚度
        Dim gjhdhj As Double = GetGirderThickestBoard(curEle, girderXs, mjjsblock, colFloor, jcmjxs)
        ' gjhdhj is rounded the same way as the scaled limits, so a value such as 200.00000001
        ' compares as 200 against minDepth or maxDepth in the gjhdhj > limit and gjhdhj <= limit
        ' tests.
        gjhdhj = Math.Round(gjhdhj, 4, MidpointRounding.AwayFromZero)

        '获取梁侧面平行与中线的线  用于算梁模板面积的
        Dim mjBlock() As CadLib.GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        If mjBlock IsNot Nothing Then
            If PubModule.IsUserDefineRule Then

            End If
        End If

#End Region

#Region " 获取待计算面积的定位线 "

        ' 获取草稿区 待计算的面积线
        Dim ClDel As Collection = Nothing
        Dim dwjsdxm() As CadLib.GraphicsBlock = Nothing

        ' ClDel starts as Nothing and goes to GetNeedCalcDTLines together with colGirder. Both
        ' ClDel and the returned dwjsdxm lines are passed unchanged into every area calculator in
        ' the loop.
        dwjsdxm = GetNeedCalcDTLines(curEle, colGirder, ClDel)
        If PubModule.IsUserDefineRule Then

        End If

#End Region

        ' This solid is taken at Medium detail, while the solids gathered at the top of the method
        ' and in the 高规损耗体积 case use Fine. gSolid is used only by GetYXParam and GetLJYParam.
        Dim gSolid As Solid = CalcGeometry3D.GetSolid(curEle, Autodesk.Revit.DB.ViewDetailLevel.Medium)

        ' 获取退台相关参数
        Dim tytgColl = GetTYTGParam(colTYTG)
        Dim yxhdDedll As Collection = Nothing
        ' yxhdDedll starts as Nothing and is filled through GetYXParam. Together with cljdDedArr
        ' from GetLJYParam, it is forwarded to the area calculators.
        GetYXParam(curEle, gSolid, colYX, yxhdDedll)

        Dim cljdDedArr As Collection = GetLJYParam(curEle, gSolid, colLJY)

        ' 获取平行梁
        Dim bjlColl As New Collection
        ' GetParallelGirderParam returns bjlArr and also fills bjlColl. Every calculator receives
        ' bjlArr, but only the area calculators receive bjlColl as well.
        Dim bjlArr = GetParallelGirderParam(curEle, colGirder, bjlColl)

#Region " 获取 悬挂高度 及 连接件类别 "

        If PubModule.IsUserDefineRule Then

        End If

        Dim xggd As Double = 0
        Dim lxjlb As String = ""

        ' The classification name read under KeyStrings.梁分类 feeds GetTQD, which decides the line
        ' type and class used below.
        Dim girderClassificationName = MemoryProperDataClass.GetComponentClassName(curEle, PubModule.m_doc, KeyStrings.梁分类)
        Dim sTemp = String.Empty

        Dim lineType = -1
        Dim lineClass = -1
        Dim TQDCls = ""
        ' lineType and lineClass start at -1, and sTemp and TQDCls start empty. GetTQD fills them.
        ' These values flow into AddTQDCharacteristic, AddTQDRemark and IsMs, so the order GetTQD,
        ' then GetgirderTJ1, then IsMs matters.
        GetTQD(curEle, girderClassificationName, lineType, lineClass, sTemp, TQDCls)
        ' Derives lxjlb and xggd from lineType. They are read only by CalcKjlLtVol in the
        ' KeyStrings.体积 & KeyStrings.肢数 case.
        GetgirderTJ1(lineType, lxjlb, xggd)
        Dim bIsMS = IsMs(sTemp)

        '获取梁Pfid1
        Dim iPfid As Integer = 0
        ' In single-component mode iPfid stays 0. It is read only in the KeyStrings.通用体系退台面积 case,
        ' where it is copied into jgs.pfid.
        If Not PubModule.IsSingleComponentCalc Then
            iPfid = GetGriderPfid1(curEle, PubModule.colHBLfids)
        End If

        Dim blockClldel As New Collection
        Dim blockClddel As New Collection

        ' Fills blockClldel and blockClddel from colFloor. The volume calculators receive
        ' blockClldel, and CalcGirderCGVol and CalcKjlLtVol also receive blockClddel.
        GetIntersectBoard(colFloor, blockClldel, blockClddel)


        Dim dwjssgmhxm As New List(Of Face)
        Dim dwjsjxm As Face = Nothing

        Dim dwjsjjdxm As New List(Of Face)

        ' Called with zero lengths and Nothing so that it only fills the face outputs. dwjsjxm is
        ' a single face used by every area calculator. dwjssgmhxm is a face list for those same
        ' calculators. dwjsjjdxm is used only by CalcKjlTopArea.
        GetPolygonGirderMBLength(PubModule.m_app, curEle, 0, 0, 0, Nothing, dwjsjxm, 0, 0, dwjssgmhxm, dwjsjjdxm)

        ' Starts False and is not reassigned in this method. It is passed into the area
        ' calculators. While it is False, the condition Not bGCZGErr lets CalcGirderCGVol and
        ' CalcGirderCGModule run.
        Dim bGCZGErr As Boolean = False

        Dim mouldAddColl As New Collection
        Dim mouldReduceColl As New Collection

        Dim blockAddColl As New Collection
        Dim blockReduceColl As New Collection
        ' 获取梁模板相关参数
        GetMouldIntersect(curEle, colGirder, blockAddColl, blockReduceColl)

        ' classCounts lists the class names for the current type. clcount lists the applied ones.
        ' A class name is processed only if it appears in both.
        Dim classCounts = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim clResult As Collection = New Collection
        Dim clResultModify As Collection = New Collection

        ' The loop runs in the order classCounts has after OrderCountItem. That order matters
        ' because the KeyStrings.工程量 case reuses resultVal, which an earlier case may have set.
        OrderCountItem(classCounts)

        Dim dcbhj As Double = 0
        Dim curType = MemoryProperDataClass.CurType
        Dim curComponent = String.Empty
        Dim clcount = GetAppliedCountItem()

        ' Each method value exposes a mode. The code compares it with KeyStrings.硬算 to skip a
        ' calculation and with KeyStrings.草稿区 to lift every limit. The plain values drive jgs and
        ' the *qd values drive jgs2.
        Dim method1 = GetMethodValue(KeyStrings.混凝土as)
        Dim method2 = GetMethodValue(KeyStrings.模板as)
        Dim method3 = GetMethodValue(KeyStrings.超规as)
        Dim method4 = GetMethodValue(KeyStrings.圈梁as)

        Dim method1qd = GetMethodQDValue(KeyStrings.混凝土as)
        Dim method2qd = GetMethodQDValue(KeyStrings.模板as)
        Dim method3qd = GetMethodQDValue(KeyStrings.超规as)
        Dim method4qd = GetMethodQDValue(KeyStrings.圈梁as)


        ' _characteristic is built up step by step. The same string is given to every CalcResult
        ' created in the loop and to several calculators, so everything appended here appears in
        ' all of them.
        Dim _characteristic = ""
        AddCharacteristic(curEle, _characteristic)
        AddTQDCharacteristic(lineType, lineClass, bIsMS, TQDCls, _characteristic)
        Dim _paramType = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), KeyStrings.类别, PubModule.m_doc)
        AddCharacteristic(KeyStrings.类别, _paramType, _characteristic)


        ' CStr keeps full double precision. For example, girderXs = Sqrt(2) gives an angle printed
        ' as roughly 45 with trailing floating-point digits.
        AddCharacteristic(KeyStrings.悬谷高度, CStr(slopeAgl), _characteristic)
        AddCharacteristic(KeyStrings.梁类型, ModelCalcTool.centerLine, _characteristic)
        ' zcHeight is in millimetres and is written in metres, so a height of 600 is recorded as
        ' 0.6 after CTDbl.
        AddCharacteristic(KeyStrings.梁高, CTDbl(zcHeight / 1000), _characteristic)

        AddAnnotation(curEle, _characteristic)

#End Region

#End Region

        ' 如果方式是放在草稿区 则所有的限定值均为无限大
        If method1.mode = KeyStrings.草稿区 Then
            ' The reset uses the unscaled Integer.MaxValue. It is still far above any real size,
            ' so every "<= limit" test passes and every "> limit" test, including the isMin flags,
            ' stays False.
            minHeight = Integer.MaxValue
            maxHeight = Integer.MaxValue

            minHeight_add = Integer.MaxValue
            maxHeight_add = Integer.MaxValue

            minDepth = Integer.MaxValue
            maxDepth = Integer.MaxValue

            minArea = Integer.MaxValue
            maxArea = Integer.MaxValue

            isMinHeight = False
            isMinDepth = False
        End If

        ' clResult and clResultModify are keyed VB Collections. Adding the same key twice raises
        ' an error, so each class name can be stored only once per call. Every successful branch
        ' below ends with Continue For for that reason.
        For Each pClassName As String In classCounts
            If clcount.Contains(pClassName) Then

                Dim isBarEndAdd As New Collection
                ' Both results start with the same characteristic and the same remark from
                ' GetRemark. The cases then differ only in which rule list, method settings,
                ' height and limits they feed into jgs versus jgs2.
                Dim jgs As New CalcResult With {.characteristic = _characteristic, .remark = GetRemark(curEle, curValue.cptClass, pClassName)}
                Dim jgs2 As New CalcResult With {.characteristic = _characteristic, .remark = GetRemark(curEle, curValue.cptClass, pClassName)}
                Select Case pClassName
                    Case KeyStrings.体积
                        ' For example, width 300 and height 600 (in millimetres) give a formula
                        ' built from 宽0.3, 乘_ and 高0.6, with result 0.3 × 0.6 = 0.18.
                        jgs.formula = KeyStrings.宽 & CTDbl(width / 1000) & KeyStrings.乘_ & KeyStrings.高 & CTDbl(height / 1000)
                        jgs.result = width / 1000 * height / 1000

                        GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                        ' 设置计算结果
                        clResult.Add(jgs, pClassName)
                        ' The same jgs object goes into both collections, so this class name does
                        ' not depend on isQDDERule.
                        clResultModify.Add(jgs, pClassName)
                        Continue For
                    Case KeyStrings.混凝土外露部分体积, KeyStrings.混凝土工程量
                        ' Without isQDDERule these two class names are skipped entirely, and
                        ' neither collection gets an entry for them.
                        If Not PubModule.isQDDERule Then Continue For
                        Dim userDefineRuleColl As ArrayList = Nothing
                        Dim userDefineRuleBaseParam As ArrayList = Nothing
                        Dim bHasValueDE As Boolean = GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam)

                        ' When GetUserDefineRule reports a rule, one CalcGirderLen run fills jgs.
                        ' That same object is then stored in both collections, so later changes to
                        ' it show in both.
                        If bHasValueDE Then
                            CalcGirderLen(userDefineRuleColl, blockAddColl, jgs, pClassName)
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs, pClassName)
                            Continue For
                        End If

                        ' Otherwise the two lists left by GetUserDefineRule are computed
                        ' separately: userDefineRuleColl into jgs and userDefineRuleBaseParam into
                        ' jgs2.
                        CalcGirderLen(userDefineRuleColl, blockAddColl, jgs, pClassName)
                        CalcGirderLen(userDefineRuleBaseParam, blockAddColl, jgs2, pClassName)

                        clResult.Add(jgs, pClassName)
                        clResultModify.Add(jgs2, pClassName)

                        Continue For

                    Case KeyStrings.高规损耗体积
                        Dim jgslcVol As Double = 0
                        Dim sldCollArr = CalcGeometry3D.GetSolids(curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
                        ' Only solids whose graphics style is named KeyStrings.高圆规 are counted.
                        ' Revit reports volume in cubic feet, and 304.8 mm per foot is cubed to
                        ' get cubic millimetres. For example, 1 ft³ becomes 28316846.592 mm³, and
                        ' after the three divisions by 1000 below it becomes about 0.0283 m³.
                        For Each pSld In sldCollArr
                            Dim graphStyle As Autodesk.Revit.DB.GraphicsStyle = CType(PubModule.m_doc.GetElement(pSld.GraphicsStyleId), Autodesk.Revit.DB.GraphicsStyle)
                            If graphStyle IsNot Nothing Then
                                If graphStyle.Name = KeyStrings.高圆规 Then
                                    jgslcVol += pSld.Volume * 304.8 * 304.8 * 304.8
                                End If
                            End If
                        Next

                        jgs.formula = CTDbl(jgslcVol / 1000 / 1000 / 1000)
                        jgs.result = jgslcVol / 1000 / 1000 / 1000

                        GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                        ' 设置计算结果
                        AddResult(clResult, clResultModify, jgs, pClassName)

                        ' Keeps this volume for the later KeyStrings.工程量 case.
                        resultVal = jgs.result

                        Continue For

                    Case KeyStrings.通用体系退台面积
                        ' AddTQDRemark uses the values from GetTQD to add remarks to both results
                        ' before anything else in this case touches them.
                        AddTQDRemark(lineType, lineClass, bIsMS, TQDCls, jgs, jgs2)

                        jgs.pfid = iPfid
                        Dim fomulaCGCG = KeyStrings.退台坡度
                        Dim bzCGCG = ""
                        ' 用户只编辑计算规则 当前模型算法默认计算规则算法
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing

                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            ' Builds the bzYJBZ and bzQDBZ prefixes from floorParam.calcCondition,
                            ' floorParam.calcConditionQD and slopeAgl. They are prefixed to the
                            ' remarks of jgs and jgs2 only after the calculation has run.
                            GetBigBiasInstanceRemark(fomulaCGCG, bzCGCG, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            ' With a user rule, one CalcKJLVol run fills jgs. jgs2 then takes
                            ' jgs's check content, formula and result.
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) Then
                                CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                           , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)

                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent

                                ' jgs2's remark is rebuilt from jgs's remark before jgs gets its
                                ' own prefix. This order keeps bzYJBZ out of jgs2, but it also
                                ' replaces whatever jgs2 held before with jgs's text.
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark
                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If

                            ' Without a user rule, the two sides are computed independently: jgs
                            ' from the user list with method4, method1 and zcHeight, and jgs2 from
                            ' the base list with method4qd, method1qd and zcHeightQD.
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleBaseParam, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs2, pClassName, method4qd, method1qd, PubModule.ZJCCondition, zcHeightQD, PubModule.CGCondition, _characteristic)

                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                        ' Reached only when isQDDERule is off. Here the result holds just the
                        ' deduction check content, and AddResult stores it.
                        GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                        AddResult(clResult, clResultModify, jgs, pClassName)
                        Continue For
                    Case KeyStrings.模板工程量
                        Dim isArc As Boolean = False
                        ' For this class name, arc girders take the plain deduction result. Only
                        ' non-arc girders go on to the volume calculation.
                        If TypeOf (GriderMidLine) Is CadLib.ArcBlock Then
                            isArc = True
                        End If
                        If isArc Then
                            GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                            ' 设置计算结果
                            AddResult(clResult, clResultModify, jgs, pClassName)
                            Continue For
                        End If
                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""

                        If isGirderAmountByHeight Then
                            If zcHeight > PubModule.CGCondition Then
                                ' For example, with CGCondition 700 and zcHeight 800, jgs.remark
                                ' gains KeyStrings.空格空格, KeyStrings.梁高, "800" and "mm". The QD
                                ' side is checked against zcHeightQD independently.
                                jgs.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeight) & "mm"
                            End If

                            If zcHeightQD > PubModule.CGCondition Then
                                jgs2.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeightQD) & "mm"
                            End If
                        End If


                        ' If isQDDERule is off for a non-arc girder, this case reaches End Select
                        ' without an Add, so no entry exists for this class name.
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            ' One shared calculation is allowed only when both heights are equal,
                            ' because CalcKJLVol takes the height as input and the two sides would
                            ' otherwise differ.
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD Then
                                CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                           , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)

                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark
                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleBaseParam, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs2, pClassName, method4qd, method1qd, PubModule.ZJCCondition, zcHeightQD, PubModule.CGCondition, _characteristic)
                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark

                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If


                    ' Unlike the previous case, this one has no arc check and no result outside
                    ' isQDDERule. Its calculation also runs only when one of the threshold tests
                    ' fires.
                    Case KeyStrings.机打模板工程量

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""

                        If isGirderAmountByHeight Then
                            If zcHeight > PubModule.CGCondition Then
                                jgs.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeight) & "mm"
                            End If
                            If zcHeightQD > PubModule.CGCondition Then
                                jgs2.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeightQD) & "mm"
                            End If
                        End If

                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing

                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""

                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            ' The shared path needs every paired input to match: the heights, the
                            ' three limit pairs and the two isMin flags. Only then is a single
                            ' CalcKJLVol run valid for both sides.
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso minDepth = maxDepth _
                            AndAlso minHeight = maxHeight _
                            AndAlso minArea = maxArea _
                            AndAlso isMinHeight = isMinDepth Then
                                ' For example, with minHeight 600, zcHeight 700 fires the test by
                                ' itself. With zcHeight 500, the run still happens if gjhdhj
                                ' exceeds minDepth, if width * height exceeds minArea, or if
                                ' isMinHeight is set. Otherwise jgs keeps its initial empty
                                ' formula and result.
                                If zcHeight > minHeight OrElse gjhdhj > minDepth OrElse width * height > minArea OrElse isMinHeight Then
                                    CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                               , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                                End If
                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark
                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If

                            If zcHeight > minHeight OrElse gjhdhj > minDepth OrElse width * height > minArea OrElse isMinHeight Then
                                CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                           , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                            End If

                            ' The QD side is tested against the second value of each pair
                            ' (maxHeight, maxDepth, maxArea) plus isMinDepth, and it uses
                            ' zcHeightQD for the height.
                            If zcHeightQD > maxHeight OrElse gjhdhj > maxDepth OrElse width * height > maxArea OrElse isMinDepth Then
                                CalcKJLVol(mjjsblock, girderXs, userDefineRuleBaseParam, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                           , bjlArr, tytgColl, jgs2, pClassName, method4qd, method1qd, PubModule.ZJCCondition, zcHeightQD, PubModule.CGCondition, _characteristic)
                            End If

                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If


                    Case KeyStrings.模板超规工程量

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""

                        If isGirderAmountByHeight Then
                            If zcHeight > PubModule.CGCondition Then
                                jgs.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeight) & "mm"
                            End If

                            If zcHeightQD > PubModule.CGCondition Then
                                jgs2.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeightQD) & "mm"
                            End If
                        End If

                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            ' Beyond the previous case's checks, the shared path here also needs
                            ' matching method2 modes and matching *_add heights, since both
                            ' control whether the calculation runs at all.
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso method2.mode = method2qd.mode _
                            AndAlso minDepth = maxDepth _
                            AndAlso minHeight = maxHeight _
                            AndAlso minArea = maxArea _
                            AndAlso isMinHeight = isMinDepth _
                            AndAlso minHeight_add = maxHeight_add Then
                                ' A calculation is done only if method2 is not KeyStrings.硬算, the
                                ' height exceeds minHeight_add and one threshold test fires. If
                                ' any of these fails, the Continue For just below stores nothing
                                ' for this class name.
                                If Not method2.mode = KeyStrings.硬算 Then
                                    If zcHeight > minHeight_add Then
                                        If zcHeight > minHeight OrElse gjhdhj > minDepth OrElse width * height > minArea OrElse isMinHeight Then
                                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                                       , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)

                                            jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                            jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                            jgs2.remark = bzQDBZ + jgs.remark
                                            jgs.remark = bzYJBZ + jgs.remark
                                            jgs2.formula = jgs.formula
                                            jgs2.result = jgs.result
                                            clResult.Add(jgs, pClassName)
                                            clResultModify.Add(jgs2, pClassName)
                                            Continue For
                                        End If
                                    End If
                                End If
                                Continue For
                            End If

                            ' In the separate path each side applies its own method mode, *_add
                            ' height and limits. Both results are stored even when neither
                            ' calculation ran.
                            If Not method2.mode = KeyStrings.硬算 Then
                                If zcHeight > minHeight_add Then

                                    If zcHeight > minHeight OrElse gjhdhj > minDepth OrElse width * height > minArea OrElse isMinHeight Then
                                        CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                                   , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                                    End If

                                End If

                            End If
                            If Not method2qd.mode = KeyStrings.硬算 Then
                                If zcHeightQD > maxHeight_add Then

                                    If zcHeightQD > maxHeight OrElse gjhdhj > maxDepth OrElse width * height > maxArea OrElse isMinDepth Then
                                        CalcKJLVol(mjjsblock, girderXs, userDefineRuleBaseParam, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                                   , bjlArr, tytgColl, jgs2, pClassName, method4qd, method1qd, PubModule.ZJCCondition, zcHeightQD, PubModule.CGCondition, _characteristic)
                                    End If
                                End If
                            End If
                            jgs.remark = bzYJBZ + jgs.remark
                            jgs2.remark = bzQDBZ + jgs2.remark
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If
                    Case KeyStrings.撬棍工程量

                        ' For this class name the arc test is reversed: non-arc girders take the
                        ' plain deduction result, and arc girders go on to CalcKJLVol.
                        Dim isArc As Boolean = False
                        If TypeOf (GriderMidLine) Is CadLib.ArcBlock Then
                            isArc = True
                        End If
                        If Not isArc Then
                            GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                            AddResult(clResult, clResultModify, jgs, pClassName)
                            Continue For
                        End If

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""

                        If isGirderAmountByHeight Then
                            If zcHeight > PubModule.CGCondition Then
                                jgs.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeight) & "mm"
                            End If

                            If zcHeightQD > PubModule.CGCondition Then
                                jgs2.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeightQD) & "mm"
                            End If
                        End If

                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            ' Sharing one result also requires the method4 and method1 modes to
                            ' match their QD counterparts, since those modes are passed into
                            ' CalcKJLVol.
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD AndAlso method4.mode = method4qd.mode AndAlso method1.mode = method1qd.mode Then
                                CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                           , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)

                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark

                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleColl, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs, pClassName, method4, method1, PubModule.ZJCCondition, zcHeight, PubModule.CGCondition, _characteristic)
                            CalcKJLVol(mjjsblock, girderXs, userDefineRuleBaseParam, dcbhj, blockAddColl, blockClldel, blockClldel, girderEndTwallColl _
                                       , bjlArr, tytgColl, jgs2, pClassName, method4qd, method1qd, PubModule.ZJCCondition, zcHeightQD, PubModule.CGCondition, _characteristic)

                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                    Case KeyStrings.模板面积
                        ' Skipped without isQDDERule. Unlike the other shared paths, this one
                        ' stores the same jgs object in both collections instead of copying fields
                        ' into jgs2.
                        If Not PubModule.isQDDERule Then Continue For
                        Dim userDefineRuleColl As ArrayList = Nothing
                        Dim userDefineRuleBaseParam As ArrayList = Nothing

                        If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) _
                        AndAlso method3qd.mode = method3.mode _
                        AndAlso method4.mode = method4qd.mode _
                        AndAlso method1.mode = method1qd.mode _
                        AndAlso zcHeight = zcHeightQD Then
                            ' For example, with CGCondition 800 and zcHeight 900, the calculation
                            ' runs unless bGCZGErr is set or method3 is KeyStrings.硬算. With
                            ' zcHeight 800 it does not run, because the test is strictly greater
                            ' than.
                            If zcHeight > PubModule.CGCondition AndAlso Not bGCZGErr AndAlso Not method3.mode = KeyStrings.硬算 Then
                                CalcGirderCGVol(curEle, girderXs, zcHeight, mjjsblock, dcbhj, PubModule.CGCondition, userDefineRuleColl, method4.mode, method1.mode _
                                                , blockAddColl, blockClldel, blockClddel, girderEndTwallColl, bjlArr, tytgColl, pClassName, jgs, _characteristic)
                            End If
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs, pClassName)
                            Continue For
                        End If

                        ' In the separate path the second side uses zcHeightQD, method3qd,
                        ' method4qd, method1qd and the base rule list against the same
                        ' CGCondition.
                        If zcHeight > PubModule.CGCondition AndAlso Not bGCZGErr AndAlso Not method3.mode = KeyStrings.硬算 Then
                            CalcGirderCGVol(curEle, girderXs, zcHeight, mjjsblock, dcbhj, PubModule.CGCondition, userDefineRuleColl, method4.mode, method1.mode _
                                            , blockAddColl, blockClldel, blockClddel, girderEndTwallColl, bjlArr, tytgColl, pClassName, jgs, _characteristic)
                        End If
                        If zcHeightQD > PubModule.CGCondition AndAlso Not bGCZGErr AndAlso Not method3qd.mode = KeyStrings.硬算 Then
                            CalcGirderCGVol(curEle, girderXs, zcHeightQD, mjjsblock, dcbhj, PubModule.CGCondition, userDefineRuleBaseParam, method4qd.mode, method1qd.mode _
                                            , blockAddColl, blockClldel, blockClddel, girderEndTwallColl, bjlArr, tytgColl, pClassName, jgs2, _characteristic)
                        End If
                        clResult.Add(jgs, pClassName)
                        clResultModify.Add(jgs2, pClassName)
                        Continue For

                    Case KeyStrings.悬挂模板面积, KeyStrings.超规面积

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""


                        ' 用户只编辑计算规则 当前模型算法默认计算规则算法
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea AndAlso isMinHeight = isMinDepth Then
                                ' CInt rounds girderXs to the nearest whole number, with halves
                                ' going to the even neighbour. For example, 1.4142 becomes 1 and
                                ' 1.5 becomes 2. The limits passed at the end are the first of
                                ' each pair together with isMinHeight.
                                CalcKjlArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                     , CInt(girderXs), bGCZGErr, zcHeight, userDefineRuleColl _
                                     , gjhdhj, bjlColl, bjlArr _
                                     , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                     , jgs, pClassName, minHeight, minDepth, minArea, isMinHeight)

                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark
                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If


                            ' The two runs differ in the height (zcHeight or zcHeightQD), the rule
                            ' list, the limit set (min* with isMinHeight, or max* with isMinDepth)
                            ' and the result object they fill.
                            CalcKjlArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                         , CInt(girderXs), bGCZGErr, zcHeight, userDefineRuleColl _
                                         , gjhdhj, bjlColl, bjlArr _
                                         , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                         , jgs, pClassName, minHeight, minDepth, minArea, isMinHeight)

                            ' 基础计算规则

                            CalcKjlArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                         , CInt(girderXs), bGCZGErr, zcHeightQD, userDefineRuleBaseParam _
                                         , gjhdhj, bjlColl, bjlArr _
                                         , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                         , jgs2, pClassName, maxHeight, maxDepth, maxArea, isMinDepth)

                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For

                        End If

                    Case KeyStrings.铝合金小三角槽工程量

                        ' If the current rule name does not contain KeyStrings.小三角凹槽 and
                        ' CGCondition is 0, this class name takes the plain deduction result and
                        ' no area is computed.
                        If Not PubModule.curCalcRuleName.Contains(KeyStrings.小三角凹槽) Then
                            If PubModule.CGCondition = 0 Then

                                GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                                AddResult(clResult, clResultModify, jgs, pClassName)
                                Continue For
                            End If
                        End If

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""


                        ' 用户只编辑计算规则 当前模型算法默认计算规则算法
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            Dim bzYJBZ As String = ""
                            Dim bzQDBZ As String = ""
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso method2.mode = method2qd.mode AndAlso method1.mode = method1qd.mode AndAlso method4.mode = method4qd.mode _
                            AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea AndAlso isMinHeight = isMinDepth Then

                                If Not method2.mode = KeyStrings.硬算 Then
                                    ' CalcKjlCGArea takes its limits in the order depth, area,
                                    ' height, which differs from CalcKjlArea's height, depth,
                                    ' area. It also takes the method1 and method4 values
                                    ' themselves, not their modes.
                                    CalcKjlCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                           , CInt(girderXs), bGCZGErr, zcHeight, userDefineRuleColl _
                                           , gjhdhj, bjlColl, bjlArr _
                                           , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1, method4 _
                                           , jgs, pClassName, minDepth, minArea, minHeight, isMinHeight, _characteristic)
                                End If
                                jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                                jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                                jgs2.remark = bzQDBZ + jgs.remark
                                jgs.remark = bzYJBZ + jgs.remark
                                jgs2.formula = jgs.formula
                                jgs2.result = jgs.result
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs2, pClassName)
                                Continue For
                            End If

                            ' In the separate path each side is skipped when its own method2 mode
                            ' is KeyStrings.硬算. An untouched result keeps its initial values but
                            ' is still stored.
                            If Not method2.mode = KeyStrings.硬算 Then
                                CalcKjlCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                                  , CInt(girderXs), bGCZGErr, zcHeight, userDefineRuleColl _
                                                  , gjhdhj, bjlColl, bjlArr _
                                                  , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1, method4 _
                                                  , jgs, pClassName, minDepth, minArea, minHeight, isMinHeight, _characteristic)
                            End If


                            If Not method2qd.mode = KeyStrings.硬算 Then

                                CalcKjlCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                                    , CInt(girderXs), bGCZGErr, zcHeightQD, userDefineRuleBaseParam _
                                                    , gjhdhj, bjlColl, bjlArr _
                                                    , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1qd, method4qd _
                                                    , jgs2, pClassName, maxDepth, maxArea, maxHeight, isMinDepth, _characteristic)

                            End If
                            jgs2.remark = bzQDBZ + jgs2.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If
                    Case KeyStrings.钢丝网隔断工程量
                        ' For this class name each collection stores a nested Collection of
                        ' results keyed by label instead of a single CalcResult. clCalcRule goes
                        ' into clResult and clResult3 into clResultModify.
                        Dim clResult3 As New Collection
                        Dim clCalcRule As Collection = New Collection
                        ' The same rule-name and CGCondition early exit as the previous case
                        ' applies here.
                        If Not PubModule.curCalcRuleName.Contains(KeyStrings.小三角凹槽) Then
                            If PubModule.CGCondition = 0 Then

                                GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                                AddResult(clResult, clResultModify, jgs, pClassName)
                                Continue For
                            End If
                        End If

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""
                        If PubModule.isQDDERule Then
                            Dim heightColl As Collection = Nothing
                            Dim heightCollQD As Collection = Nothing
                            ' heightColl and heightCollQD come back as flat lists of pairs. At
                            ' each odd index is a height in metres; at the next index is the label
                            ' under which that height's result is stored.
                            GetItemAddValue(MemoryProperDataClass.CurType, pClassName, KeyStrings.梁高, heightColl, heightCollQD)
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            ' Here the prefixes are written straight into jgs.remark and
                            ' jgs2.remark before any calculation, not kept aside and prefixed
                            ' afterwards.
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, jgs.remark, jgs2.remark)

                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso method2.mode = method2qd.mode AndAlso method1.mode = method1qd.mode AndAlso method4.mode = method4qd.mode _
                            AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea Then
                                Dim cgColl As New Collection
                                If heightColl.Count > 0 Then
                                    ' Results are cached by height text in cgColl. For example,
                                    ' given heightColl = {0.8, "A", 0.8, "B"}, the first pair
                                    ' computes and stores the result under "A" and caches it under
                                    ' "0.8". The second pair copies the cached result into "B"
                                    ' without recomputing.
                                    For i As Integer = 1 To heightColl.Count Step 2
                                        If cgColl.Contains(CStr(heightColl(i))) Then
                                            jgs2 = CType(cgColl(CStr(heightColl(i))), CalcResult).Copy()
                                            clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                        Else
                                            ' The Object value from the list is multiplied by 1000
                                            ' before CDbl, so 0.8 becomes a cgHeight of 800
                                            ' millimetres.
                                            Dim cgHeight As Double = CDbl(heightColl(i) * 1000)
                                            ' The result is computed only if the girder is taller
                                            ' than this entry's height but no taller than
                                            ' minHeight, the section and board are within minArea
                                            ' and minDepth, the mode is not KeyStrings.硬算 and
                                            ' bGCZGErr is False. jgs2 is not reset between
                                            ' entries, so an entry whose test fails stores a copy
                                            ' of whatever jgs2 holds at that point.
                                            If Not method2.mode = KeyStrings.硬算 AndAlso zcHeight > cgHeight AndAlso zcHeight <= minHeight AndAlso width * height <= minArea And gjhdhj <= minDepth AndAlso Not bGCZGErr Then
                                                CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, cgHeight, minHeight, userDefineRuleColl, method4.mode, method1.mode _
                                                                   , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs2, dwjssgmhxm, dwjsjxm, _characteristic, zcHeight, False)
                                            End If
                                            clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                            cgColl.Add(jgs2.Copy(), CStr(heightColl(i)))
                                        End If
                                    Next
                                End If
                                ' In the shared path the QD loop looks up the same cgColl. A QD
                                ' height already computed for the plain side therefore reuses that
                                ' plain result.
                                If heightCollQD.Count > 0 Then
                                    For i As Integer = 1 To heightCollQD.Count Step 2
                                        If cgColl.Contains(CStr(heightCollQD(i))) Then
                                            jgs = CType(cgColl(CStr(heightCollQD(i))), CalcResult).Copy()
                                            clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                        Else
                                            Dim cgHeight As Double = CDbl(heightCollQD(i) * 1000)
                                            If Not method2qd.mode = KeyStrings.硬算 AndAlso zcHeightQD > cgHeight AndAlso zcHeightQD <= maxHeight AndAlso width * height <= maxArea And gjhdhj <= maxDepth AndAlso Not bGCZGErr Then
                                                CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, cgHeight, maxHeight, userDefineRuleBaseParam, method4qd.mode, method1qd.mode _
                                                                   , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs, dwjssgmhxm, dwjsjxm, _characteristic, zcHeightQD, False)
                                            End If
                                            clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                            cgColl.Add(jgs.Copy(), CStr(heightCollQD(i)))
                                        End If
                                    Next
                                End If
                                ' Both stored items are Collections. Code reading clResult must
                                ' handle this case differently from the single CalcResult entries.
                                clResult.Add(clCalcRule, pClassName)
                                clResultModify.Add(clResult3, pClassName)
                                Continue For
                            End If

                            ' In the separate path each side has its own cache, cgColl1 or
                            ' cgColl2, so no result crosses between jgs and jgs2.
                            Dim cgColl1 As New Collection
                            If heightColl.Count > 0 Then
                                For i As Integer = 1 To heightColl.Count Step 2
                                    If cgColl1.Contains(CStr(heightColl(i))) Then
                                        jgs2 = CType(cgColl1(CStr(heightColl(i))), CalcResult).Copy()
                                        clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                    Else
                                        Dim cgHeight As Double = CDbl(heightColl(i) * 1000)
                                        If Not method2.mode = KeyStrings.硬算 AndAlso zcHeight > cgHeight AndAlso zcHeight <= minHeight AndAlso width * height <= minArea And gjhdhj <= minDepth AndAlso Not bGCZGErr Then
                                            CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, cgHeight, minHeight, userDefineRuleColl, method4.mode, method1.mode _
                                                               , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs2, dwjssgmhxm, dwjsjxm, _characteristic, zcHeight, False)
                                        End If
                                        clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                        cgColl1.Add(jgs2.Copy(), CStr(heightColl(i)))
                                    End If
                                Next
                            End If
                            Dim cgColl2 As New Collection
                            If heightCollQD.Count > 0 Then
                                For i As Integer = 1 To heightCollQD.Count Step 2
                                    If cgColl2.Contains(CStr(heightCollQD(i))) Then
                                        jgs = CType(cgColl2(CStr(heightCollQD(i))), CalcResult).Copy()
                                        clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                    Else
                                        Dim cgHeight As Double = CDbl(heightCollQD(i) * 1000)
                                        If Not method2qd.mode = KeyStrings.硬算 AndAlso zcHeightQD > cgHeight AndAlso zcHeightQD <= maxHeight AndAlso width * height <= maxArea And gjhdhj <= maxDepth AndAlso Not bGCZGErr Then
                                            CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, cgHeight, maxHeight, userDefineRuleBaseParam, method4qd.mode, method1qd.mode _
                                                               , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs, dwjssgmhxm, dwjsjxm, _characteristic, zcHeightQD, False)
                                        End If
                                        clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                        cgColl2.Add(jgs.Copy(), CStr(heightCollQD(i)))
                                    End If
                                Next
                            End If
                            clResult.Add(clCalcRule, pClassName)
                            clResultModify.Add(clResult3, pClassName)
                        End If
                        Continue For
                    Case KeyStrings.隔断面积
                        ' The steps match the steel-mesh case, but the height test and the
                        ' CalcGirderCGModule arguments are different.
                        Dim clResult3 As New Collection
                        Dim clCalcRule As Collection = New Collection
                        If Not PubModule.curCalcRuleName.Contains(KeyStrings.小三角凹槽) Then
                            If PubModule.CGCondition = 0 Then

                                GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                                AddResult(clResult, clResultModify, jgs, pClassName)
                                Continue For
                            End If
                        End If

                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""
                        If PubModule.isQDDERule Then
                            Dim heightColl As Collection = Nothing
                            Dim heightCollQD As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, pClassName, KeyStrings.梁高, heightColl, heightCollQD)
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, jgs.remark, jgs2.remark)

                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso method2.mode = method2qd.mode AndAlso method1.mode = method1qd.mode AndAlso method4.mode = method4qd.mode _
                            AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea Then
                                Dim cgColl As New Collection
                                If heightColl.Count > 0 Then
                                    For i As Integer = 1 To heightColl.Count Step 2
                                        If cgColl.Contains(CStr(heightColl(i))) Then
                                            jgs2 = CType(cgColl(CStr(heightColl(i))), CalcResult).Copy()
                                            clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                        Else
                                            Dim cgHeight As Double = CDbl(heightColl(i) * 1000)
                                            ' The test here compares the girder height with
                                            ' PubModule.CGCondition, not with the entry's height.
                                            ' CalcGirderCGModule receives CGCondition where the
                                            ' previous case passed cgHeight, and cgHeight in the
                                            ' two places where that case passed minHeight and
                                            ' zcHeight.
                                            If Not method2.mode = KeyStrings.硬算 AndAlso zcHeight > PubModule.CGCondition AndAlso zcHeight <= minHeight AndAlso width * height <= minArea And gjhdhj <= minDepth AndAlso Not bGCZGErr Then
                                                CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, PubModule.CGCondition, cgHeight, userDefineRuleColl, method4.mode, method1.mode _
                                                                   , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs2, dwjssgmhxm, dwjsjxm, _characteristic, cgHeight, False)
                                            End If
                                            clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                            cgColl.Add(jgs2.Copy(), CStr(heightColl(i)))
                                        End If
                                    Next
                                End If
                                If heightCollQD.Count > 0 Then
                                    For i As Integer = 1 To heightCollQD.Count Step 2
                                        If cgColl.Contains(CStr(heightCollQD(i))) Then
                                            jgs = CType(cgColl(CStr(heightCollQD(i))), CalcResult).Copy()
                                            clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                        Else
                                            Dim cgHeight As Double = CDbl(heightCollQD(i) * 1000)
                                            If Not method2qd.mode = KeyStrings.硬算 AndAlso zcHeightQD > PubModule.CGCondition AndAlso zcHeightQD <= maxHeight AndAlso width * height <= maxArea And gjhdhj <= maxDepth AndAlso Not bGCZGErr Then
                                                CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, PubModule.CGCondition, cgHeight, userDefineRuleBaseParam, method4qd.mode, method1qd.mode _
                                                                   , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs, dwjssgmhxm, dwjsjxm, _characteristic, cgHeight, False)
                                            End If
                                            clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                            cgColl.Add(jgs.Copy(), CStr(heightCollQD(i)))
                                        End If
                                    Next
                                End If
                                clResult.Add(clCalcRule, pClassName)
                                clResultModify.Add(clResult3, pClassName)
                                Continue For
                            End If

                            Dim cgColl1 As New Collection
                            If heightColl.Count > 0 Then
                                For i As Integer = 1 To heightColl.Count Step 2
                                    If cgColl1.Contains(CStr(heightColl(i))) Then
                                        jgs2 = CType(cgColl1(CStr(heightColl(i))), CalcResult).Copy()
                                        clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                    Else
                                        Dim cgHeight As Double = CDbl(heightColl(i) * 1000)
                                        ' The separate path applies the same CGCondition-based
                                        ' test, once per side, with its own cache.
                                        If Not method2.mode = KeyStrings.硬算 AndAlso zcHeight > PubModule.CGCondition AndAlso zcHeight <= minHeight AndAlso width * height <= minArea And gjhdhj <= minDepth AndAlso Not bGCZGErr Then
                                            CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, PubModule.CGCondition, cgHeight, userDefineRuleColl, method4.mode, method1.mode _
                                                               , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs2, dwjssgmhxm, dwjsjxm, _characteristic, cgHeight, False)
                                        End If
                                        clCalcRule.Add(jgs2.Copy(), CStr(heightColl(i + 1)))
                                        cgColl1.Add(jgs2.Copy(), CStr(heightColl(i)))
                                    End If
                                Next
                            End If
                            Dim cgColl2 As New Collection
                            If heightCollQD.Count > 0 Then
                                For i As Integer = 1 To heightCollQD.Count Step 2
                                    If cgColl2.Contains(CStr(heightCollQD(i))) Then
                                        jgs = CType(cgColl2(CStr(heightCollQD(i))), CalcResult).Copy()
                                        clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                    Else
                                        Dim cgHeight As Double = CDbl(heightCollQD(i) * 1000)
                                        If Not method2qd.mode = KeyStrings.硬算 AndAlso zcHeightQD > PubModule.CGCondition AndAlso zcHeightQD <= maxHeight AndAlso width * height <= maxArea And gjhdhj <= maxDepth AndAlso Not bGCZGErr Then
                                            CalcGirderCGModule(curEle, girderXs, mjBlock, dwjsdxm, PubModule.CGCondition, cgHeight, userDefineRuleBaseParam, method4qd.mode, method1qd.mode _
                                                               , ClDel, girderEndTwallColl, bjlArr, tytgColl, yxhdDedll, cljdDedArr, pClassName, jgs, dwjssgmhxm, dwjsjxm, _characteristic, cgHeight, False)
                                        End If
                                        clResult3.Add(jgs.Copy(), CStr(heightCollQD(i + 1)))
                                        cgColl2.Add(jgs.Copy(), CStr(heightCollQD(i)))
                                    End If
                                Next
                            End If
                            clResult.Add(clCalcRule, pClassName)
                            clResultModify.Add(clResult3, pClassName)
                        End If
                        Continue For

                    Case KeyStrings.后浇带模板面积
                        ' Skipped without isQDDERule. The shared path stores one object in both
                        ' collections, and CalcKjlGDArea receives the *_add height as its last
                        ' threshold.
                        If Not PubModule.isQDDERule Then Continue For
                        Dim userDefineRuleColl As ArrayList = Nothing
                        Dim userDefineRuleBaseParam As ArrayList = Nothing

                        If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                            AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea AndAlso minHeight_add = maxHeight_add AndAlso isMinHeight = isMinDepth Then
                            CalcKjlGDArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                          , CInt(girderXs), bGCZGErr, zcHeight, minHeight, minDepth, minArea, userDefineRuleColl _
                                          , gjhdhj, bjlColl, bjlArr _
                                          , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                          , jgs, pClassName, minHeight_add, isMinHeight)
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs, pClassName)
                            Continue For
                        End If

                        CalcKjlGDArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                      , CInt(girderXs), bGCZGErr, zcHeight, minHeight, minDepth, minArea, userDefineRuleColl _
                                      , gjhdhj, bjlColl, bjlArr _
                                      , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                      , jgs, pClassName, minHeight_add, isMinHeight)
                        ' The QD run pairs zcHeightQD with maxHeight, maxDepth, maxArea,
                        ' maxHeight_add and isMinDepth, mirroring the plain run's min values.
                        CalcKjlGDArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                      , CInt(girderXs), bGCZGErr, zcHeightQD, maxHeight, maxDepth, maxArea, userDefineRuleBaseParam _
                                      , gjhdhj, bjlColl, bjlArr _
                                      , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                      , jgs2, pClassName, maxHeight_add, isMinDepth)
                        clResult.Add(jgs, pClassName)
                        clResultModify.Add(jgs2, pClassName)
                        Continue For

                    Case KeyStrings.后浇带钢结构
                        Dim bzFomula = KeyStrings.超规高度
                        Dim bzFomula2 = ""
                        ' This check comes after the remark formula is set up but before any rule
                        ' lookup, so without isQDDERule nothing is stored for this class name.
                        If Not PubModule.isQDDERule Then Continue For
                        Dim userDefineRuleColl As ArrayList = Nothing
                        Dim userDefineRuleBaseParam As ArrayList = Nothing
                        Dim bzYJBZ As String = ""
                        Dim bzQDBZ As String = ""
                        GetBigBiasInstanceRemark(bzFomula, bzFomula2, floorParam.calcCondition, floorParam.calcConditionQD, slopeAgl, bzYJBZ, bzQDBZ)

                        ' Every paired input must match for a single CalcKjlGDCGArea run,
                        ' including the three method modes and the *_add heights. jgs2 then copies
                        ' jgs's fields.
                        If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                        AndAlso method2.mode = method2qd.mode AndAlso method1.mode = method1qd.mode AndAlso method4.mode = method4qd.mode _
                        AndAlso minHeight_add = maxHeight_add AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea AndAlso isMinHeight = isMinDepth Then
                            If Not method2.mode = KeyStrings.硬算 Then
                                CalcKjlGDCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                                , CInt(girderXs), bGCZGErr, zcHeight, minHeight, minDepth, minArea, userDefineRuleColl _
                                                , gjhdhj, bjlColl, bjlArr _
                                                , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1, method4 _
                                                , jgs, pClassName, minHeight_add, isMinHeight, _characteristic)
                            End If
                            jgs2.col3DCheckAddContent = jgs.col3DCheckAddContent
                            jgs2.col3DCheckDedContent = jgs.col3DCheckDedContent
                            jgs2.remark = bzQDBZ + jgs.remark
                            jgs.remark = bzYJBZ + jgs.remark
                            jgs2.formula = jgs.formula
                            jgs2.result = jgs.result
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                        If Not method2.mode = KeyStrings.硬算 Then
                            CalcKjlGDCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                            , CInt(girderXs), bGCZGErr, zcHeight, minHeight, minDepth, minArea, userDefineRuleColl _
                                            , gjhdhj, bjlColl, bjlArr _
                                            , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1, method4 _
                                            , jgs, pClassName, minHeight_add, isMinHeight, _characteristic)
                        End If
                        If Not method2qd.mode = KeyStrings.硬算 Then
                            CalcKjlGDCGArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                            , CInt(girderXs), bGCZGErr, zcHeightQD, maxHeight, maxDepth, maxArea, userDefineRuleBaseParam _
                                            , gjhdhj, bjlColl, bjlArr _
                                            , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr, method1qd, method4qd _
                                            , jgs2, pClassName, maxHeight_add, isMinDepth, _characteristic)
                        End If
                        jgs2.remark = bzQDBZ + jgs2.remark
                        jgs.remark = bzYJBZ + jgs.remark
                        clResult.Add(jgs, pClassName)
                        clResultModify.Add(jgs2, pClassName)
                        Continue For

                    ' The case key is the two strings joined, so a class name equal to
                    ' KeyStrings.体积 & KeyStrings.肢数 lands here and not in the KeyStrings.体积 case.
                    Case KeyStrings.体积 & KeyStrings.肢数
                        If Not PubModule.isQDDERule Then Continue For
                        Dim userDefineRuleColl As ArrayList = Nothing
                        Dim userDefineRuleBaseParam As ArrayList = Nothing

                        If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) Then
                            ' CalcKjlLtVol uses xggd and lxjlb from GetgirderTJ1. It takes no
                            ' height or method arguments, so its two runs differ only in the rule
                            ' list and the target result.
                            CalcKjlLtVol(mjjsblock, xggd, lxjlb, girderXs, bGCZGErr, userDefineRuleColl, blockAddColl, blockClldel, blockClddel _
                                         , girderEndTwallColl, bjlArr, tytgColl, jgs, dcbhj, pClassName)
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs, pClassName)
                            Continue For
                        End If

                        CalcKjlLtVol(mjjsblock, xggd, lxjlb, girderXs, bGCZGErr, userDefineRuleColl, blockAddColl, blockClldel, blockClddel _
                                     , girderEndTwallColl, bjlArr, tytgColl, jgs, dcbhj, pClassName)
                        CalcKjlLtVol(mjjsblock, xggd, lxjlb, girderXs, bGCZGErr, userDefineRuleBaseParam, blockAddColl, blockClldel, blockClddel _
                                     , girderEndTwallColl, bjlArr, tytgColl, jgs2, dcbhj, pClassName)
                        ' 设置计算结果
                        clResult.Add(jgs, pClassName)
                        clResultModify.Add(jgs2, pClassName)
                        Continue For

                    Case KeyStrings.弧形梁工程量
                        ' Only arc girders are computed here. Any other girder takes the plain
                        ' deduction result.
                        Dim isArc As Boolean = False
                        If TypeOf (GriderMidLine) Is CadLib.ArcBlock Then
                            isArc = True
                        End If

                        If Not isArc Then
                            GetDedectionsCheckContent(curEle, isBarEndAdd, MemoryProperDataClass.CurType, pClassName, jgs)
                            AddResult(clResult, clResultModify, jgs, pClassName)
                            Continue For
                        End If


                        If isGirderAmountByHeight Then
                            If zcHeight > PubModule.CGCondition Then
                                jgs.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeight) & "mm"
                            End If

                            If zcHeightQD > PubModule.CGCondition Then
                                jgs2.remark += KeyStrings.空格空格 & KeyStrings.梁高 & CTDbl(zcHeightQD) & "mm"
                            End If
                        End If

                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD Then
                                ' isArc is always True at this point, because the non-arc branch
                                ' has already continued.
                                CalcKjlArcArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                       , CInt(girderXs), isArc, bGCZGErr, userDefineRuleColl _
                                       , gjhdhj, bjlColl, bjlArr _
                                       , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                       , jgs, pClassName)
                                ' 设置计算结果
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs, pClassName)
                                Continue For
                            End If

                            CalcKjlArcArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                       , CInt(girderXs), isArc, bGCZGErr, userDefineRuleColl _
                                       , gjhdhj, bjlColl, bjlArr _
                                       , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                       , jgs, pClassName)
                            CalcKjlArcArea(dwjssgmhxm, dwjsjxm, mjBlock, dwjsdxm _
                                       , CInt(girderXs), isArc, bGCZGErr, userDefineRuleBaseParam _
                                       , gjhdhj, bjlColl, bjlArr _
                                       , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                       , jgs2, pClassName)
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                    Case KeyStrings.弧形梁模板工程量
                        ' CalcKjlGDMBZC uses only the single face dwjsjxm, not the face lists or
                        ' the area lines. Without isQDDERule nothing is stored for this class
                        ' name.
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing
                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) AndAlso zcHeight = zcHeightQD _
                                AndAlso minHeight = maxHeight AndAlso minDepth = maxDepth AndAlso minArea = maxArea AndAlso minHeight_add = maxHeight_add AndAlso isMinHeight = isMinDepth Then
                                CalcKjlGDMBZC(dwjsjxm, CInt(girderXs) _
                                              , bGCZGErr, zcHeight, minHeight, minDepth, minArea _
                                              , userDefineRuleColl _
                                              , gjhdhj, bjlColl, bjlArr _
                                              , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                              , jgs, pClassName, minHeight_add, isMinHeight)
                                ' 设置计算结果
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs, pClassName)
                                Continue For
                            End If

                            CalcKjlGDMBZC(dwjsjxm, CInt(girderXs) _
                                          , bGCZGErr, zcHeight, minHeight, minDepth, minArea _
                                          , userDefineRuleColl _
                                          , gjhdhj, bjlColl, bjlArr _
                                          , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                          , jgs, pClassName, minHeight_add, isMinHeight)
                            CalcKjlGDMBZC(dwjsjxm, CInt(girderXs) _
                                   , bGCZGErr, zcHeightQD, maxHeight, maxDepth, maxArea _
                                   , userDefineRuleBaseParam _
                                   , gjhdhj, bjlColl, bjlArr _
                                   , blockAddColl, blockReduceColl, ClDel, girderEndTwallColl, tytgColl, yxhdDedll, cljdDedArr _
                                   , jgs2, pClassName, maxHeight_add, isMinDepth)
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                    Case KeyStrings.上翻出头
                        ' The length comes from CurGraphy.CalcLen and is shared by both
                        ' CalcKjlTopArea runs.
                        Dim slantLen = CurGraphy.CalcLen()
                        If PubModule.isQDDERule Then
                            Dim userDefineRuleColl As ArrayList = Nothing
                            Dim userDefineRuleBaseParam As ArrayList = Nothing

                            If GetUserDefineRule(curType, pClassName, userDefineRuleColl, userDefineRuleBaseParam) Then

                                ' This is the only calculator fed from the pole-area step (zrab,
                                ' hrmcd, poleDedColl) and the only one that reads dwjsjjdxm.
                                CalcKjlTopArea(dwjsjjdxm,
                                           mjBlock, dwjsdxm,
                                           slantLen,
                                           girderXs,
                                           userDefineRuleColl,
                                           ClDel,
                                           bjlArr,
                                           zrab,
                                           hrmcd,
                                           poleDedColl, girderEndTwallColl, jgs, pClassName)
                                ' 设置计算结果
                                clResult.Add(jgs, pClassName)
                                clResultModify.Add(jgs, pClassName)
                                Continue For
                            End If


                            CalcKjlTopArea(dwjsjjdxm,
                                           mjBlock, dwjsdxm,
                                           slantLen,
                                           girderXs,
                                           userDefineRuleColl,
                                           ClDel,
                                           bjlArr,
                                           zrab,
                                           hrmcd,
                                           poleDedColl, girderEndTwallColl, jgs, pClassName)
                            CalcKjlTopArea(dwjsjjdxm,
                                           mjBlock, dwjsdxm,
                                           slantLen,
                                           girderXs,
                                           userDefineRuleBaseParam,
                                           ClDel,
                                           bjlArr,
                                           zrab,
                                           hrmcd,
                                           poleDedColl, girderEndTwallColl, jgs2, pClassName)
                            ' 设置计算结果
                            clResult.Add(jgs, pClassName)
                            clResultModify.Add(jgs2, pClassName)
                            Continue For
                        End If

                    Case KeyStrings.工程量
                        Dim tb1YL = New Collection
                        Dim tb2YL = New Collection

                        ' A zero resultVal leaves this class name out of both collections. For
                        ' example, if no solid had the KeyStrings.高圆规 style, nothing is stored.
                        If resultVal <> 0 Then
                            jgs.formula = CTDbl(resultVal)
                            jgs.result = resultVal
                            ' GetMass receives jgs as both inputs and fills two collections. tb2YL
                            ' is stored in clResult and tb1YL in clResultModify.
                            GetMass(pClassName, jgs, jgs, tb1YL, tb2YL)
                            clResult.Add(tb2YL, pClassName)
                            clResultModify.Add(tb1YL, pClassName)
                        End If

                        Continue For
                    Case Else
                        ' An unmatched class name gets an empty formula and a zero result but is
                        ' not added to either collection.
                        jgs.formula = ""
                        jgs.result = 0
                End Select

            End If
        Next


        ' The reductions run only under isQDDERule. When it is off, clResult and clResultModify
        ' are built but not handed to these reducers.
        If PubModule.isQDDERule Then

            ' Each collection is reduced in its own mode: clResult, which holds the jgs side, with
            ' Mode.ZDYDE, and clResultModify, which holds the jgs2 side, with Mode.ZDYQD.
            GetItemResult(clResult, Mode.ZDYDE)
            GetItemResult(clResultModify, Mode.ZDYQD)

            ' GetQDResult receives both collections after their item results are in place, so it
            ' must run after the two GetItemResult calls.
            GetQDResult(clResult, clResultModify)

            ' The enterprise step receives only clResultModify, and it runs last, after
            ' GetQDResult.
            GetEnterpriseResult(clResultModify)

        End If

    End Sub
#End Region

End Class
